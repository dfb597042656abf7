Imports System.IO
Imports DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Places a symbol block at the GPS position of each geotagged photo, hyperlinked to the photo
''' (the link ImgLinkInspect previews and ImgGpsUpd writes back from). The block is rotated by the
''' photo's GPS image direction when asked and the photo has one.
''' </summary>
Public Class ImgSymbols

    ''' <summary>
    ''' Registry subkey under "C3DTools" and help key.
    ''' </summary>
    Private ObjKey As String = "ImgSymPlc"

    ''' <summary>
    ''' The symbol defined when the drawing has no block of the chosen default name: a circle with a
    ''' line pointing along the block's X axis (the camera direction).
    ''' </summary>
    Private SymDef As String = "GpsCamera"

    ''' <summary>
    ''' The inputs are checked and the symbol block made sure of first. Each listed photo then gets
    ''' one block at its projected GPS point, optionally turned to its image direction and linked to
    ''' the file. Photos without coordinates are reported and skipped. One transaction, committed at
    ''' the end, holds every insert.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        If ImgLst.Items.Count = 0 Then
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        ' A zero or negative size is rejected, because it would give a degenerate insert scale.
        Dim SymScl As Double = GenStrings.ToDouble(SymSiz.Text)
        If SymScl <= 0.0 Or GenStrings.IsInvalid(SymBlk.Text) Then
            MsgBox("Symbol Name and Scale Required!", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If

        Dim ImgCnt As Integer = 0
        ProgressInit(ActEdt, "Processing: ", ImgLst.Items.Count)

        Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction

            ' The default symbol is defined when missing; any other name must already be a block
            ' of the drawing.
            If Not BlockList(ActDbs, False, False).Contains(SymBlk.Text) Then
                ' The default name matches in any case, and the block is created under the text as
                ' typed, for example "gpscamera".
                If SymBlk.Text.Equals(SymDef, StringComparison.OrdinalIgnoreCase) Then
                    Dim BlkOid As ObjectId = BlockAdd(ActDbs, SymBlk.Text)
                    Dim BlkObj As BlockTableRecord = CType(BlkOid.GetObject(OpenMode.ForWrite), BlockTableRecord)
                    ' The geometry is drawn in block units, so the insertion scale SymScl sets its
                    ' drawn size.
                    SupExtBlockRec.AddStrings(BlkObj, New List(Of String)({"LC,0,0.0,0.0,0.5", "LL,0,0.0,0.0,1.0,0.0"}))
                Else
                    MsgBox("Block [" & SymBlk.Text & "] Not Defined In Drawing!", MsgBoxStyle.Exclamation, Me.Text)
                    ' Exit Sub inside the Using disposes the transaction uncommitted before any
                    ' insert is made.
                    Exit Sub
                End If
            End If

            ' Model space, the block record and the layer are fetched once for all photos. The
            ' layer is created even when no photo ends up placed.
            Dim SpcRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim BlkRec As BlockTableRecord = SupExtDatabase.BlockRecByName(ActDbs, SymBlk.Text, OpenMode.ForRead)
            Dim LayOid As ObjectId = SupExtDatabase.LayerAdd(ActDbs, SymLay.Text, -1)

            For Each ImgFil As String In ImgLst.Items
                Dim GeoNfo As GenImage.ImageInfo = GenImage.GetGeoInfo(ImgFil)
                ' Longitude is X and latitude Y, the order Project.FromLatLon receives here.
                Dim LatLng As New Point3d(GeoNfo.LngVal, GeoNfo.LatVal, GeoNfo.AltVal)
                ' As in ImgGeoIns, a photo is skipped only when all three values are zero.
                If Not LatLng.Equals(Point3d.Origin) Then
                    ' Only photos with coordinates reach this point. The projected Z keeps the
                    ' altitude unless SymElv is off.
                    Dim InsPnt As Point3d = Project.FromLatLon(LatLng, -1)
                    If Not SymElv.Checked Then InsPnt = New Point3d(InsPnt.X, InsPnt.Y, 0.0)
                    Dim RotAng As Double = 0.0
                    If SymRot.Checked Then
                        ' The photo file is opened a second time here just for the direction tag.
                        Dim HdgDeg As Double = ImageDirection(ImgFil)
                        ' A photo without a usable direction keeps rotation 0. The compass heading
                        ' goes through GenMath.Azimuth2Math before it is used as the insert angle.
                        If Not Double.IsNaN(HdgDeg) Then RotAng = GenMath.Azimuth2Math(HdgDeg)
                    End If
                    Dim SymRef As BlockReference = SupExtBlockRec.AddInsert(SpcRec, BlkRec, InsPnt, SymScl, RotAng, Nothing)
                    SymRef.LayerId = LayOid
                    Dim HypLnk As New HyperLink
                    ' The link holds the path as listed, and its description is the bare file
                    ' name: "IMG_01.jpg" gives "IMG_01".
                    HypLnk.Name = ImgFil
                    HypLnk.Description = Path.GetFileNameWithoutExtension(ImgFil)
                    SymRef.Hyperlinks.Add(HypLnk)
                    ImgCnt += 1
                Else
                    EchoString(ActEdt, "DS> [" + Path.GetFileNameWithoutExtension(ImgFil) + "] Ignored, Zero Lat/Long !!!", True)
                End If
                ' The bar advances for skipped photos as well.
                ProgressBump(ActEdt)
            Next

            Tx.Commit()
        End Using

        ProgressStop(ActEdt)
        ' The total counts placed symbols only, not skipped photos.
        EchoString(ActEdt, "DS> Total of (" + ImgCnt.ToString + ") image symbols placed.", True)
        Me.Close()

    End Sub

    ''' <summary>
    ''' The photo's GPS image direction in degrees (EXIF tag 17, one rational), NaN when absent.
    ''' </summary>
    Private Function ImageDirection(ImgFil As String) As Double
        ' NaN is the "no direction" marker; Accept_Click tests for it with Double.IsNaN.
        ImageDirection = Double.NaN
        ' The Bitmap holds the file open; Using releases it before the function returns.
        Using BmpImg As New Drawing.Bitmap(ImgFil)
            If BmpImg.PropertyIdList.Contains(17) Then
                Dim PrpVal() As Byte = BmpImg.GetPropertyItem(17).Value
                If PrpVal IsNot Nothing AndAlso PrpVal.Length >= 8 Then
                    ' The rational is two 32-bit unsigned integers, numerator then denominator.
                    ' For example 9000 and 100 give 90.0 degrees.
                    Dim DenVal As UInteger = BitConverter.ToUInt32(PrpVal, 4)
                    ' A zero denominator leaves NaN instead of dividing.
                    If DenVal <> 0 Then ImageDirection = BitConverter.ToUInt32(PrpVal, 0) / CDbl(DenVal)
                End If
            End If
        End Using
    End Function

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub ImgAdd_Click(sender As Object, e As EventArgs) Handles ImgAdd.Click
        Using FilDlg As New OpenFileDialog
            FilDlg.Title = "Select Images"
            FilDlg.Filter = "All Supported Formats|*.jpg;*.tif|" _
                            & "Joint Photographic Experts Group (*.jpg)|*.jpg|" _
                            & "Tagged Image File (*.tif)|*.tif"
            FilDlg.Multiselect = True
            If FilDlg.ShowDialog(Me) = DialogResult.OK Then
                For Each FilNam As String In FilDlg.FileNames
                    ' A path already in the list is not added twice.
                    If Not ImgLst.Items.Contains(FilNam) Then ImgLst.Items.Add(FilNam)
                Next
            End If
        End Using
    End Sub

    Private Sub ImgClr_Click(sender As Object, e As EventArgs) Handles ImgClr.Click
        ImgLst.Items.Clear()
    End Sub

    Private Sub ImgDel_Click(sender As Object, e As EventArgs) Handles ImgDel.Click
        ' Removing from the last selected index down keeps the remaining selected indices valid.
        For Idx As Integer = ImgLst.SelectedIndices.Count - 1 To 0 Step -1
            ImgLst.Items.RemoveAt(ImgLst.SelectedIndices(Idx))
        Next
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SymBlk", SymBlk.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SymSiz", SymSiz.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SymLay", SymLay.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SymRot", SymRot.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SymElv", SymElv.Checked)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction
            ' The combo lists the drawing's blocks. The saved name set below may be one that isn't
            ' in this list.
            SymBlk.Items.AddRange(BlockList(ActDbs, False, False).ToArray)
            Tx.Commit()
        End Using
        ' The default symbol name is the one Accept_Click can create when it is missing.
        SymBlk.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "SymBlk", SymDef)
        SymSiz.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "SymSiz", "1.0")
        SymLay.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "SymLay", "ImgSymbols")
        SymRot.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "SymRot", True)
        SymElv.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "SymElv", False)
        Me.KeyPreview = True
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
