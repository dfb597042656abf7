Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Samples a lidar (LAS) file along the sample lines of one group of the alignment picked in
''' the list: the lidar points within half the band width of a sample line are moved onto it,
''' keep their elevation, and are joined in order along the line into one 3D polyline per
''' sample line, on the given layer.
''' </summary>
Public Class SecSampleLidar

    ''' <summary>
    ''' Used both as the registry subkey for the saved width and layer and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "SecSmpLid"

    ''' <summary>
    ''' Refills the group list for the chosen alignment and selects the first group, so SerLst
    ''' always belongs to the alignment shown.
    ''' </summary>
    Private Sub AliLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AliLst.SelectedIndexChanged
        SerLst.Items.Clear()
        Using TmTrs As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AliOid As ObjectId = Alignments.GetObjectId(AliLst.Text)
            ' An alignment name that gives no valid id leaves the group list empty, and sampling
            ' then exits at its first check.
            If AliOid.IsValid Then SerLst.Items.AddRange(ComSections.GetSeriesNames(AliOid).ToArray)
        End Using
        If SerLst.Items.Count > 0 Then SerLst.SelectedIndex = 0
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub FilBro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilBro.Click
        Using FilDia As New OpenFileDialog
            FilDia.Filter = "Lidar Files (*.las)|*.las|All Files (*.*)|*.*"
            If FilDia.ShowDialog(Me) = DialogResult.OK Then FilNam.Text = FilDia.FileName
        End Using
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        Using TmTrs As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AliNam As List(Of String) = Alignments.GetList()
            If AliNam.Count > 0 Then AliLst.Items.AddRange(AliNam.ToArray)
        End Using
        ' Selecting the first alignment raises SelectedIndexChanged, which fills the group list.
        If AliLst.Items.Count > 0 Then AliLst.SelectedIndex = 0
        ' The last width and layer are restored, with the designer text as the default.
        WidVal.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "WidVal", WidVal.Text)
        LayNam.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "LayNam", LayNam.Text)
    End Sub

    ''' <summary>
    ''' Saved on every close, including Cancel, so the next session starts from these values.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("C3DTools", ObjKey, "WidVal", WidVal.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "LayNam", LayNam.Text)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' The lidar file is read once; each point is tested against every segment of every sample
    ''' line of the group. A sample line with fewer than two points near it gets no polyline.
    ''' </summary>
    Private Sub SmpPrc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SmpPrc.Click
        If AliLst.SelectedIndex < 0 OrElse SerLst.SelectedIndex < 0 Then Exit Sub
        ' The width must be numeric and above zero. Half of it is the allowed plan distance on
        ' each side, so 2.0 means 1.0 either side.
        If Not IsNumeric(WidVal.Text) OrElse GenStrings.ToDouble(WidVal.Text) <= 0 Then
            MsgBox("The band width must be a number above zero.", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        Dim HlfWid As Double = GenStrings.ToDouble(WidVal.Text) / 2.0
        Dim CldLst As New List(Of Point3d)
        Using LasRdr As New LidarReader
            ' File.Exists is checked first so Open is never tried on a missing path.
            If Not File.Exists(FilNam.Text) OrElse Not LasRdr.Open(FilNam.Text) Then
                MsgBox("Lidar file not readable: " & FilNam.Text, MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If
            ' Every record is read in file order into memory before any sample line is processed.
            ' A point count of zero reads nothing.
            For PntCnt As UInteger = 1 To LasRdr.PointCount
                Dim CldRec As CloudSupport.CloudPoint = LasRdr.GetRecord()
                CldLst.Add(New Point3d(CldRec.X, CldRec.Y, CldRec.Z))
            Next
        End Using

        Dim PlyCnt As Integer = 0
        Using CurTrs As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AliOid As ObjectId = Alignments.GetObjectId(AliLst.Text)
            ' Layer "0" is used when the name is blank or invalid.
            Dim LayOid As ObjectId = SupExtDatabase.LayerAdd(ActDbs, IIf(IsInvalid(LayNam.Text), "0", LayNam.Text))
            Dim BtrObj As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
            For Each SmpKvp As KeyValuePair(Of Double, ObjectId) In ComSections.GetSampleIds(AliOid, SerLst.Text)
                ' The vertices of this sample line, walked below segment by segment.
                Dim SmpPts As List(Of Point3d) = ComSections.GetSamplePoints(SmpKvp.Value, True)
                ' distance along the sample line → lidar point moved onto it
                Dim FndPts As New SortedDictionary(Of Double, Point3d)
                For Each CldPnt As Point3d In CldLst
                    ' RunLen adds up the lengths of earlier segments, so each key is the distance
                    ' from the start of the sample line.
                    Dim RunLen As Double = 0
                    For SegCnt As Integer = 0 To SmpPts.Count - 2
                        Dim BegPnt As Point3d = SmpPts(SegCnt), EndPnt As Point3d = SmpPts(SegCnt + 1)
                        Dim SegVec As Vector3d = EndPnt - BegPnt
                        Dim SegLen As Double = SegVec.Length
                        If SegLen > 0 Then
                            ' AloVal is the length of the point's projection onto the segment. For
                            ' segment (0,0,0)-(10,0,0) and point (4,3,z) it is 4, the foot is
                            ' (4,0,0) and the plan offset is 3, which a 5.0 band (HlfWid 2.5)
                            ' rejects.
                            Dim AloVal As Double = (CldPnt - BegPnt).DotProduct(SegVec) / SegLen
                            ' Only points whose foot falls within the segment are tested here. At
                            ' a shared vertex both segments can qualify, and the earlier one is
                            ' tried first.
                            If AloVal >= 0 AndAlso AloVal <= SegLen Then
                                Dim OnnPnt As Point3d = BegPnt + SegVec * (AloVal / SegLen)
                                ' The offset is measured in plan only; the elevation of the lidar
                                ' point is kept.
                                Dim OffVal As Double = Math.Sqrt((CldPnt.X - OnnPnt.X) ^ 2 + (CldPnt.Y - OnnPnt.Y) ^ 2)
                                ' A point whose distance is already taken is not added here and
                                ' goes on to the later segments.
                                If OffVal <= HlfWid AndAlso Not FndPts.ContainsKey(RunLen + AloVal) Then
                                    FndPts.Add(RunLen + AloVal, New Point3d(OnnPnt.X, OnnPnt.Y, CldPnt.Z))
                                    ' Exit For stops at the first accepting segment, so a lidar
                                    ' point adds at most one vertex per sample line.
                                    Exit For
                                End If
                            End If
                        End If
                        RunLen += SegLen
                    Next
                Next
                ' A sample line with fewer than two points near it gets no polyline.
                If FndPts.Count < 2 Then Continue For
                ' The sorted keys give the vertices in order along the sample line; the polyline
                ' is open.
                Dim NewPly As New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(FndPts.Values.ToArray), False)
                NewPly.SetDatabaseDefaults()
                NewPly.LayerId = LayOid
                BtrObj.AppendEntity(NewPly)
                CurTrs.AddNewlyCreatedDBObject(NewPly, True)
                PlyCnt += 1
            Next
            ' A single commit adds the polylines for all sample lines together.
            CurTrs.Commit()
        End Using
        StaLbl.Text = PlyCnt & " sample lines sampled from " & CldLst.Count & " lidar points."
        EchoString(ActEdt, "DS> " & StaLbl.Text, True)
    End Sub

End Class
