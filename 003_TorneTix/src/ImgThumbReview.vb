Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Palette: thumbnails of the images hyperlinked to model space objects (the links ImgLinkInspect
''' previews one at a time). Activating a thumbnail zooms to its object and selects it.
''' </summary>
Public Class ImgThumbReview
    ''' <summary>
    ''' Registry subkey under "C3DTools" and help key.
    ''' </summary>
    Private ObjKey As String = "ImgThmRev"
    ''' <summary>
    ''' Upper case without the dot, the same list as ImgLinkInspect.
    ''' </summary>
    Private ExtLst As New List(Of String) From {"BMP", "EMF", "GIF", "JPG", "PNG",
                                                "TIF", "TIFF", "WMF"}

    ''' <summary>
    ''' The first link of the entity whose extension is an image one, resolved against the drawing
    ''' folder when relative; empty when none.
    ''' </summary>
    Private Function ImageLink(ChkEnt As Entity) As String
        ' Empty means "no image", and ThumbScan tests for it with IsValid.
        ImageLink = ""
        For Each HypLnk As HyperLink In ChkEnt.Hyperlinks
            If HypLnk.Name.Length > 3 Then
                ' The extension is the text after the last dot, upper-cased, so "Site.Photo.jpg"
                ' gives "JPG".
                Dim ExtStr As String = HypLnk.Name.ToUpper.Substring(HypLnk.Name.LastIndexOf("."c) + 1)
                If ExtLst.Contains(ExtStr) Then
                    ImageLink = HypLnk.Name
                    ' Only the first image link counts. A relative link is resolved against the
                    ' drawing's full path, so the file check in ThumbScan sees a real location.
                    If IsRelativeName(ImageLink) Then ImageLink = GetRelativeRev(DwgFull(ActEdt), ImageLink)
                    Exit For
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Lists every model space object with an image link whose file exists, one thumbnail each.
    ''' </summary>
    Friend Sub ThumbScan()
        ThmLst.Items.Clear()
        ThmImg.Images.Clear()
        ' A value under 16 falls back to 96, and anything over 256 is capped: "8" gives 96 and
        ' "300" gives 256.
        Dim ThmPix As Integer = GenStrings.ToInteger(ThmSiz.Text)
        If ThmPix < 16 Then ThmPix = 96
        ' Changing ImageSize on an image list holding images clears them, so the size is set only
        ' after the clear.
        ThmImg.ImageSize = New Drawing.Size(Math.Min(ThmPix, 256), Math.Min(ThmPix, 256))
        Dim ImgCnt As Integer = 0
        Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim SpcRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForRead)
            ' Model space entities are visited in storage order, and the thumbnails appear in that
            ' order.
            For Each EntOid As ObjectId In SpcRec
                Dim ChkEnt As Entity = TryCast(EntOid.GetObject(OpenMode.ForRead), Entity)
                If ChkEnt IsNot Nothing AndAlso ChkEnt.Hyperlinks.Count > 0 Then
                    Dim ImgFil As String = ImageLink(ChkEnt)
                    If GenStrings.IsValid(ImgFil) AndAlso IO.File.Exists(ImgFil) Then
                        ' A thumbnail copy goes into the image list, and the full bitmap is
                        ' disposed straight away.
                        Using SrcBmp As Drawing.Bitmap = GenImage.LoadByStream(ImgFil)
                            ThmImg.Images.Add(SrcBmp.GetThumbnailImage(ThmImg.ImageSize.Width, ThmImg.ImageSize.Height, Nothing, IntPtr.Zero))
                        End Using
                        ' Both lists start empty and grow together, so ImgCnt is the index of the
                        ' image just added.
                        Dim ThmItm As ListViewItem = ThmLst.Items.Add(IO.Path.GetFileNameWithoutExtension(ImgFil), ImgCnt)
                        ' The ObjectId in Tag is what ThmLst_ItemActivate zooms to and selects.
                        ThmItm.Tag = EntOid
                        ThmItm.ToolTipText = ImgFil
                        ImgCnt += 1
                    End If
                End If
            Next
            Tx.Commit()
        End Using
        ThmCnt.Text = ImgCnt.ToString & " Images"
    End Sub

    ''' <summary>
    ''' The palette is modeless, so the document is locked before the database is read or the view
    ''' changed.
    ''' </summary>
    Private Sub ThmLst_ItemActivate(sender As Object, e As EventArgs) Handles ThmLst.ItemActivate
        If ThmLst.SelectedItems.Count = 0 Then Exit Sub
        Dim EntOid As ObjectId = CType(ThmLst.SelectedItems(0).Tag, ObjectId)
        ' An object erased since the scan is ignored, leaving view and selection as they were.
        If EntOid.IsErased Then Exit Sub
        Using DocLck As DocumentLock = ActEdt.Document.LockDocument
            Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ObjExt As Extents3d = SupExtEditor.Extents(ActEdt, New List(Of ObjectId)({EntOid}))
                ZoomWindow(ActEdt, ObjExt.MinPoint, ObjExt.MaxPoint, 50)
                Tx.Commit()
            End Using
            ' The selection is set after the zoom, inside the lock, so the object is both shown
            ' and picked.
            ActEdt.SetImpliedSelection(New ObjectId() {EntOid})
        End Using
    End Sub

    Private Sub ThmScn_Click(sender As Object, e As EventArgs) Handles ThmScn.Click
        ' The scan reads the database from the palette, so the document is locked around it.
        Using DocLck As DocumentLock = ActEdt.Document.LockDocument
            ThumbScan()
        End Using
    End Sub

    Private Sub ThmClr_Click(sender As Object, e As EventArgs) Handles ThmClr.Click
        ThmLst.Items.Clear()
        ThmImg.Images.Clear()
        ThmCnt.Text = "0 Images"
    End Sub

    ''' <summary>
    ''' Only the size is restored here; thumbnails appear after a scan is run.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) = True Then SetDark(Me, AppUseBlu)
        ThmSiz.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "ThmSiz", "96")
    End Sub

    ''' <summary>
    ''' The size is saved only on a list selection, not as text is typed.
    ''' </summary>
    Private Sub ThmSiz_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ThmSiz.SelectedIndexChanged
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ThmSiz", ThmSiz.Text)
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' Help needs an active editor, so it does nothing when no document is open.
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.Count > 0 Then ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
