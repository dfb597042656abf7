' Shows a preview of the image that an entity's hyperlink points to while the cursor hovers over
' that entity in an AutoCAD drawing. On load, the form hooks the editor's PointMonitor event for
' the active drawing and for each drawing created later. HoverCallBack then reads the first picked
' entity in a read-only transaction and takes its first hyperlink whose extension is in ExtLst. It
' resolves a relative name against the drawing and loads the file into PicBox, with the file's
' name shown in FilLbl. The clear and help buttons work on the same picture box and help key.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class ImgLinkInspect
    Private ObjKey As String = "ImgLnkIns"
    ''' <summary>
    ''' Entries are upper case because the hover code uppercases the text after the last dot before
    ''' looking it up, so "site.jpg" yields "JPG".
    ''' </summary>
    Private ExtLst As New List(Of String) From {"BMP", "EMF", "GIF", "JPG", "PNG",
                                                "TIF", "TIFF", "WMF"}
    Private Sub DocCreated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        ' Uses the created drawing from e, or the active one when Load calls with Nothing.
        Dim Doc As Document = If(e IsNot Nothing, e.Document, Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        If Doc IsNot Nothing Then AddHandler Doc.Editor.PointMonitor, AddressOf HoverCallBack
    End Sub
    Private Sub ImgClr_Click(sender As Object, e As EventArgs) Handles ImgClr.Click
        ' Disposing before clearing releases the bitmap and any stream it holds.
        If PicBox.Image IsNot Nothing Then
            PicBox.Image.Dispose()
            PicBox.Image = Nothing
        End If
    End Sub
    Private Sub HoverCallBack(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        Try

            'REFRENCE DISPLAY
            Dim Pths() As FullSubentityPath = e.Context.GetPickedEntities()
            If Pths.Length > 0 Then
            Dim Hover As FullSubentityPath = Pths(0)
            ' The transaction only reads and is never committed; leaving the Using block ends it.
            Using TmpTrn As Transaction = ActEdt.Document.TransactionManager.StartTransaction()
                Dim HovEnt As Entity = TmpTrn.GetObject(Hover.GetObjectIds(0), OpenMode.ForRead)
                Dim HypStr As String = ""

                If HovEnt.Hyperlinks.Count > 0 Then
                    Using Hyplnks As HyperLinkCollection = HovEnt.Hyperlinks
                            For Each Hyplnk As HyperLink In Hyplnks
                                ' Names of three characters or fewer are skipped, and the first
                                ' remaining link with a listed extension wins and ends the loop.
                                If Hyplnk.Name.Length > 3 Then
                                Dim ExtInspStr As String = Hyplnk.Name.ToUpper.Substring(Hyplnk.Name.LastIndexOf("."c) + 1)
                                If ExtLst.Contains(ExtInspStr) = True Then
                                    HypStr = Hyplnk.Name
                                    Exit For
                                End If
                            End If
                        Next
                    End Using
                    End If
                    ' With no matching link, the picture already shown stays in place.
                    If HypStr.Length > 0 Then
                        If IsRelativeName(HypStr) = True Then
                            HypStr = GetRelativeRev(DwgFull(ActEdt), HypStr)
                        End If

                    If System.IO.File.Exists(HypStr) = True Then
                        ' The old image is disposed before it is replaced, so each hover that
                        ' finds a file releases the previous bitmap.
                        If PicBox.Image IsNot Nothing Then
                            PicBox.Image.Dispose()
                            PicBox.Image = Nothing
                        End If
                        'Hard to release File with Using so:
                        If System.IO.Path.GetExtension(HypStr).ToUpper = ".GIF" Then
                            PicBox.Image = New Bitmap(HypStr)
                        Else
                            Dim AMemStr As New System.IO.MemoryStream()
                            ' FileShare.ReadWrite lets other processes keep the file open for
                            ' reading or writing during the copy, and the handle closes as soon as
                            ' the bytes are in memory.
                            Using ANewFS As New System.IO.FileStream(HypStr, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                                ANewFS.CopyTo(AMemStr)
                            End Using
                            AMemStr.Position = 0
                            ' The in-memory copy stays open with the image, which needs its stream.
                            PicBox.Image = System.Drawing.Image.FromStream(AMemStr)
                        End If
                        FilLbl.Text = System.IO.Path.GetFileNameWithoutExtension(HypStr)
                        FilLbl.ToolTipText = HypStr


                    End If
                End If
            End Using
            End If
        Catch ex As Exception
            ' Any failure during hovering is only written to debug output, so a bad link or
            ' unreadable image does not stop the cursor tracking.
            Debug.Print(ex.Message & ex.StackTrace)
        End Try
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) = True Then SetDark(Me, AppUseBlu)

        ' The handler covers drawings created later, and the direct call with Nothing hooks the
        ' drawing that is active at load time.
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        DocCreated(Nothing, Nothing)

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' Help is requested only while a drawing is open, because ActEdt is passed to ShowHelp
        ' together with ObjKey.
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.Count > 0 Then ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
