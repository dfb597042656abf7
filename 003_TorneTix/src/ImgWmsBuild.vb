Imports System.IO
Imports DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Requests one map image (WMS 1.1.1 GetMap, EPSG:4326) covering a drawing window from the WMS
''' server in WmsSrv, saves it with a world file in drawing coordinates and inserts it as a
''' geo-referenced image.
''' </summary>
Public Class ImgWmsBuild

    ''' <summary>
    ''' Registry subkey under "C3DTools" and help key.
    ''' </summary>
    Private ObjKey As String = "ImgWmsGet"

    ''' <summary>
    ''' Checks the window, server and file first, then downloads the map, writes its world file, and
    ''' inserts it in one transaction. Any failed check or download leaves the drawing untouched and
    ''' the form open.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        Dim WinExt As New Extents3d
        ' Returns False unless both corners read as "x,y" numbers. WinExt comes back ordered as
        ' min and max whichever corner was typed first.
        If Not ImgTmsTiles.WindowFrom(WinMin.Text, WinMax.Text, WinExt) Then
            MsgBox("Window Corners Required!", MsgBoxStyle.Exclamation, Me.Text) : Exit Sub
        End If
        If GenStrings.IsInvalid(WmsSrv.Text) Then
            MsgBox("WMS Server Not Set!", MsgBoxStyle.Exclamation, Me.Text) : Exit Sub
        End If
        ' OrElse tests the folder only when a file name is set.
        If GenStrings.IsInvalid(ImgFil.Text) OrElse Not Directory.Exists(Path.GetDirectoryName(ImgFil.Text)) Then
            MsgBox("Invalid Image File Selected", MsgBoxStyle.Exclamation, Me.Text) : Exit Sub
        End If

        ' The window's corners in longitude/latitude give the request box.
        Dim GeoExt As Extents3d = Project.TransformExtents(Project.DwgCodeGet, Project.GeoSys, WinExt)
        ' Invariant culture keeps "." as the decimal mark, so a value such as 12.5 cannot come out
        ' as "12,5" and split the comma-separated BBOX.
        Dim Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim ImgWid As Integer = CInt(WmsWid.Value), ImgHgt As Integer = CInt(WmsHgt.Value)
        ' A server text that already holds a query gets the parameters after "&", otherwise after
        ' "?". STYLES is sent empty to ask for each layer's default style. BBOX is min longitude,
        ' min latitude, max longitude, max latitude, as EPSG:4326 takes it in WMS 1.1.1.
        Dim ReqStr As String = WmsSrv.Text & If(WmsSrv.Text.Contains("?"), "&", "?") &
            "SERVICE=WMS&VERSION=1.1.1&REQUEST=GetMap&SRS=EPSG:4326&STYLES=" &
            "&LAYERS=" & Uri.EscapeDataString(WmsLay.Text) &
            "&FORMAT=" & Uri.EscapeDataString(WmsFmt.Text) &
            "&BBOX=" & GeoExt.MinPoint.X.ToString(Inv) & "," & GeoExt.MinPoint.Y.ToString(Inv) & "," & GeoExt.MaxPoint.X.ToString(Inv) & "," & GeoExt.MaxPoint.Y.ToString(Inv) &
            "&WIDTH=" & ImgWid & "&HEIGHT=" & ImgHgt
        EchoString(ActEdt, "DS> Requesting Map Image ... ", False)
        ' On failure the reason goes to the command line, a box is shown, and nothing is inserted.
        Try
            Using WebCli As New Net.WebClient
                WebCli.DownloadFile(ReqStr, ImgFil.Text)
            End Using
        Catch ex As Exception
            EchoString(ActEdt, "DS> WMS Request Failed: " & ex.Message, True)
            MsgBox("WMS Request Failed!", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End Try

        ' The image's outer corners, from the request box, are placed in the drawing system.
        Dim GeoPts As New List(Of Point3d)({New Point3d(GeoExt.MinPoint.X, GeoExt.MaxPoint.Y, 0.0),
                                            New Point3d(GeoExt.MaxPoint.X, GeoExt.MaxPoint.Y, 0.0),
                                            New Point3d(GeoExt.MinPoint.X, GeoExt.MinPoint.Y, 0.0)})
        ' The corners go in as upper-left, upper-right and lower-left, the order WorldFromCorners
        ' takes as TopLft, TopRgt and BotLft.
        Dim DwgPts As List(Of Point3d) = Project.FromLatLon(GeoPts)
        ' The requested WIDTH and HEIGHT serve as the pixel counts. For example, a top edge 2048
        ' units long at 1024 pixels gives a step of 2 units per pixel, and the first pixel's
        ' centre lies 1 unit in from the corner. If the projection turns the box, the steps keep
        ' both their X and Y parts.
        Dim WldLst As List(Of Double) = ImgTmsTiles.WorldFromCorners(DwgPts(0), DwgPts(1), DwgPts(2), ImgWid, ImgHgt)
        ' The world file sits beside the image: ".png" gives ".pgw" and ".jpg" gives ".jgw".
        ImgTmsTiles.WorldWrite(ImgFil.Text, WldLst)

        Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim BlkRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim ImgDef As RasterImageDef = ImageLoad(ActDbs, ImgFil.Text)
            Dim ImgIns As RasterImage = AddImage(BlkRec, ImgDef, WldLst)
            ' The image goes on the layer named in WmsLyr.
            ImgIns.LayerId = SupExtDatabase.LayerAdd(ActDbs, WmsLyr.Text, -1)
            ' The image goes under the existing linework.
            MoveToBottom(BlkRec, ImgIns.ObjectId)
            Tx.Commit()
        End Using
        EchoString(ActEdt, "DS> Map Image [" & Path.GetFileName(ImgFil.Text) & "] Inserted.", True)
        ' Closing runs MainForm_FormClosing, which stores the settings.
        Me.Close()

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub FilSel_Click(sender As Object, e As EventArgs) Handles FilSel.Click
        Using FilDlg As New SaveFileDialog
            FilDlg.Title = "Map Image File"
            FilDlg.Filter = "Portable Network Graphics (*.png)|*.png|Joint Photographic Experts Group (*.jpg)|*.jpg"
            ' FilterIndex counts from 1, so a jpeg format preselects the jpg filter and any other
            ' format preselects png.
            FilDlg.FilterIndex = If(WmsFmt.Text = "image/jpeg", 2, 1)
            If FilDlg.ShowDialog(Me) = DialogResult.OK Then ImgFil.Text = FilDlg.FileName
        End Using
    End Sub

    ''' <summary>
    ''' These values are read back by MainForm_Load under the same subkey the next time the form
    ''' opens.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("C3DTools", ObjKey, "WmsSrv", WmsSrv.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "WmsLay", WmsLay.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "WmsFmt", WmsFmt.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "WmsWid", CInt(WmsWid.Value))
        GenRegistry.RegPutValue("C3DTools", ObjKey, "WmsHgt", CInt(WmsHgt.Value))
        GenRegistry.RegPutValue("C3DTools", ObjKey, "WmsLyr", WmsLyr.Text)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        ' The server address is a setting only: no address is built in.
        WmsSrv.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "WmsSrv", "")
        WmsLay.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "WmsLay", "")
        WmsFmt.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "WmsFmt", "image/png")
        ' A stored size is clamped into the control's range before it is assigned, since setting
        ' Value outside Minimum..Maximum throws. A value above Maximum becomes Maximum.
        WmsWid.Value = Math.Max(WmsWid.Minimum, Math.Min(WmsWid.Maximum, CInt(GenRegistry.RegGetValue("C3DTools", ObjKey, "WmsWid", 1024))))
        WmsHgt.Value = Math.Max(WmsHgt.Minimum, Math.Min(WmsHgt.Maximum, CInt(GenRegistry.RegGetValue("C3DTools", ObjKey, "WmsHgt", 1024))))
        WmsLyr.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "WmsLyr", "ImgWms")
        Me.KeyPreview = True
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' The corners are sorted, so picking (10,50) and then (30,20) gives WinMin "10,20" and WinMax
    ''' "30,50". Both are written with "." decimals.
    ''' </summary>
    Private Sub WinPik_Click(sender As Object, e As EventArgs) Handles WinPik.Click
        FormHide(ActEdt, Me, False)
        Dim CorOne As PromptPointResult = ActEdt.GetPoint(vbLf & "DS> First Corner: ")
        If CorOne.Status = PromptStatus.OK Then
            Dim CorTwo As PromptPointResult = ActEdt.GetCorner(vbLf & "DS> Other Corner: ", CorOne.Value)
            If CorTwo.Status = PromptStatus.OK Then
                Dim Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
                WinMin.Text = Math.Min(CorOne.Value.X, CorTwo.Value.X).ToString(Inv) & "," & Math.Min(CorOne.Value.Y, CorTwo.Value.Y).ToString(Inv)
                WinMax.Text = Math.Max(CorOne.Value.X, CorTwo.Value.X).ToString(Inv) & "," & Math.Max(CorOne.Value.Y, CorTwo.Value.Y).ToString(Inv)
            End If
        End If
        ' The form comes back whether the picks were accepted or cancelled; on cancel the window
        ' fields keep their old text.
        Me.Visible = True
    End Sub

End Class
