Imports System.IO
Imports DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Fetches the map tiles (Web Mercator, XYZ or TMS numbering) covering a drawing window at one
''' zoom level from the tile server in TilSrv, saves each with a world file in drawing coordinates,
''' and inserts it as a geo-referenced image.
''' </summary>
Public Class ImgTmsTiles

    ''' <summary>
    ''' Registry subkey under "C3DTools" and help key.
    ''' </summary>
    Private ObjKey As String = "ImgTmsTil"

    ''' <summary>
    ''' The six world file values (file order) of an image of Wid x Hgt pixels whose upper-left,
    ''' upper-right and lower-left outer corners are TopLft, TopRgt and BotLft: one pixel step along
    ''' each image axis, and the centre of the upper-left pixel.
    ''' </summary>
    Friend Shared Function WorldFromCorners(TopLft As Point3d, TopRgt As Point3d, BotLft As Point3d, Wid As Integer, Hgt As Integer) As List(Of Double)
        Dim StpX As Vector3d = (TopRgt - TopLft) / Wid
        Dim StpY As Vector3d = (BotLft - TopLft) / Hgt
        Dim CenPnt As Point3d = TopLft + (StpX + StpY) * 0.5
        Return New List(Of Double)({StpX.X, StpX.Y, StpY.X, StpY.Y, CenPnt.X, CenPnt.Y})
    End Function

    ''' <summary>
    ''' Writes the world file beside the image (".png" gives ".pgw", the rule ImgWldCmd reads).
    ''' </summary>
    Friend Shared Sub WorldWrite(ImgFil As String, WldLst As List(Of Double))
        Dim ImgExt As String = Path.GetExtension(ImgFil)
        Dim WldFil As String = Path.ChangeExtension(ImgFil, (ImgExt.Substring(1, 1) & ImgExt.Substring(3, 1) & "w").ToLower)
        Using WldOut As New StreamWriter(WldFil, False, System.Text.Encoding.Default)
            For Each WldVal As Double In WldLst
                WldOut.WriteLine(WldVal.ToString("f16", Globalization.CultureInfo.InvariantCulture))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The drawing window typed as "x,y" in WinMin and WinMax, or False when either is not a point.
    ''' </summary>
    Friend Shared Function WindowFrom(MinTxt As String, MaxTxt As String, ByRef WinExt As Extents3d) As Boolean
        WindowFrom = False
        Dim MinLst() As String = MinTxt.Split(","c) : Dim MaxLst() As String = MaxTxt.Split(","c)
        If MinLst.Length < 2 Or MaxLst.Length < 2 Then Exit Function
        If Not (IsNumeric(MinLst(0)) And IsNumeric(MinLst(1)) And IsNumeric(MaxLst(0)) And IsNumeric(MaxLst(1))) Then Exit Function
        WinExt = New Extents3d(New Point3d(GenStrings.ToDouble(MinLst(0)), GenStrings.ToDouble(MinLst(1)), 0.0), New Point3d(GenStrings.ToDouble(MinLst(0)), GenStrings.ToDouble(MinLst(1)), 0.0))
        WinExt.AddPoint(New Point3d(GenStrings.ToDouble(MaxLst(0)), GenStrings.ToDouble(MaxLst(1)), 0.0))
        WindowFrom = True
    End Function

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        Dim WinExt As New Extents3d
        If Not WindowFrom(WinMin.Text, WinMax.Text, WinExt) Then
            MsgBox("Window Corners Required!", MsgBoxStyle.Exclamation, Me.Text) : Exit Sub
        End If
        If GenStrings.IsInvalid(TilSrv.Text) Then
            MsgBox("Tile Server Not Set!", MsgBoxStyle.Exclamation, Me.Text) : Exit Sub
        End If
        If Not Directory.Exists(TilFol.Text) Then
            MsgBox("Invalid Output Folder Selected", MsgBoxStyle.Exclamation, Me.Text) : Exit Sub
        End If

        Dim UseLev As Integer = CInt(TilLev.Value)
        Dim GeoExt As Extents3d = Project.TransformExtents(Project.DwgCodeGet, Project.GeoSys, WinExt)
        Dim TilWin As Project.RowColWind = Project.TileWindow(GeoExt, UseLev)
        Dim TilCnt As Integer = 0
        ProgressInit(ActEdt, "Tiles: ", TilWin.TotCnt)

        Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim BlkRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim LayOid As ObjectId = SupExtDatabase.LayerAdd(ActDbs, TilLay.Text, -1)
            Using WebCli As New Net.WebClient
                For RowVal As Integer = TilWin.RowMin To TilWin.RowMax
                    For ColVal As Integer = TilWin.ColMin To TilWin.ColMax
                        ' {z}, {x} and {y} take the zoom, column and row (rows from the north);
                        ' {-y} takes the TMS row, counted from the south.
                        Dim TmsRow As Integer = (1 << UseLev) - 1 - RowVal
                        Dim TilUrl As String = TilSrv.Text.Replace("{z}", UseLev.ToString).Replace("{x}", ColVal.ToString).Replace("{-y}", TmsRow.ToString).Replace("{y}", RowVal.ToString)
                        Dim TilFil As String = Path.Combine(TilFol.Text, "Tile_" & UseLev & "_" & ColVal & "_" & RowVal & ".png")
                        Try
                            WebCli.DownloadFile(TilUrl, TilFil)
                        Catch ex As Exception
                            EchoString(ActEdt, "DS> [" & TilUrl & "] " & ex.Message, True)
                            ProgressBump(ActEdt)
                            Continue For
                        End Try
                        Dim TilWid As Integer, TilHgt As Integer
                        Using TilImg As Drawing.Image = GenImage.LoadByStream(TilFil)
                            TilWid = TilImg.Width : TilHgt = TilImg.Height
                        End Using
                        ' Corners come back bottom left, top left, top right, bottom right.
                        Dim TilPts As List(Of Point3d) = Project.FromLatLon(Project.TileExtents(RowVal, ColVal, UseLev))
                        Dim WldLst As List(Of Double) = WorldFromCorners(TilPts(1), TilPts(2), TilPts(0), TilWid, TilHgt)
                        WorldWrite(TilFil, WldLst)
                        Dim ImgDef As RasterImageDef = ImageLoad(ActDbs, TilFil)
                        Dim ImgIns As RasterImage = AddImage(BlkRec, ImgDef, WldLst)
                        ImgIns.LayerId = LayOid
                        ' Tiles go under the linework, as ImgWldCmd inserts images.
                        MoveToBottom(BlkRec, ImgIns.ObjectId)
                        TilCnt += 1
                        ProgressBump(ActEdt)
                    Next
                Next
            End Using
            Tx.Commit()
        End Using

        ProgressStop(ActEdt)
        EchoString(ActEdt, "DS> Total of (" + TilCnt.ToString + ") tiles inserted.", True)
        Me.Close()

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub FolSel_Click(sender As Object, e As EventArgs) Handles FolSel.Click
        Using FbdExp As New FolderBrowserDialog With {.Description = "Select Folder", .ShowNewFolderButton = True}
            If Directory.Exists(TilFol.Text) Then FbdExp.SelectedPath = TilFol.Text
            If FbdExp.ShowDialog(Me) = DialogResult.OK Then TilFol.Text = FbdExp.SelectedPath
        End Using
    End Sub

    ''' <summary>
    ''' Shows how many tiles the window takes at the chosen level.
    ''' </summary>
    Private Sub CountChanged(sender As Object, e As EventArgs) Handles TilLev.ValueChanged, WinMin.TextChanged, WinMax.TextChanged
        Dim WinExt As New Extents3d
        If WindowFrom(WinMin.Text, WinMax.Text, WinExt) Then
            Try
                Dim GeoExt As Extents3d = Project.TransformExtents(Project.DwgCodeGet, Project.GeoSys, WinExt)
                TilCnt.Text = "Tiles: " & Project.TileWindow(GeoExt, CInt(TilLev.Value)).TotCnt.ToString
            Catch ex As Exception
                TilCnt.Text = "Tiles: ?"
            End Try
        Else
            TilCnt.Text = "Tiles: 0"
        End If
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("C3DTools", ObjKey, "TilSrv", TilSrv.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "TilLev", CInt(TilLev.Value))
        GenRegistry.RegPutValue("C3DTools", ObjKey, "TilFol", TilFol.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "TilLay", TilLay.Text)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        ' The server address is a setting only: no address is built in.
        TilSrv.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "TilSrv", "")
        TilLev.Value = Math.Max(TilLev.Minimum, Math.Min(TilLev.Maximum, CInt(GenRegistry.RegGetValue("C3DTools", ObjKey, "TilLev", 15))))
        TilFol.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "TilFol", DwgPath(ActEdt))
        TilLay.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "TilLay", "ImgTiles")
        Me.KeyPreview = True
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Picks the window in the drawing with the form out of the way.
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
        Me.Visible = True
    End Sub

End Class
