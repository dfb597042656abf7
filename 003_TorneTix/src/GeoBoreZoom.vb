' Lists named block references returned by CoresInDrawing and zooms the editor to the one picked.
' Load fills WrkDic and the list box with its keys. Choosing an entry looks its text up in WrkDic
' and passes that block's insertion point to ZoomCenter. The size passed is the number typed in
' ZomScl, or the current VIEWSIZE if that text isn't a number.
Imports Autodesk.AutoCAD.DatabaseServices
Imports DotNetSupp.GenForms
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class GeoBoreZoom

    ''' <summary>
    ''' This is filled on Load, and selection lookups rely on each list entry matching one of its
    ''' keys.
    ''' </summary>
    Dim WrkDic As Dictionary(Of String, ObjectId)

    Private Sub CorLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CorLst.SelectedIndexChanged

        Using Application.DocumentManager.MdiActiveDocument.LockDocument

            Using Tra As Transaction = ActDbs.TransactionManager.StartTransaction

                Dim BloId = WrkDic.Item(CorLst.Text)
                Dim INetwork As BlockReference = BloId.GetObject(OpenMode.ForRead)

                Dim ViwSiz As Double
                ' For example, "abc" fails to parse, so the drawing's current view size is used
                ' instead.
                If Not Double.TryParse(ZomScl.Text, ViwSiz) Then ViwSiz = CDbl(Application.GetSystemVariable("VIEWSIZE"))

                ZoomCenter(ActEdt, INetwork.Position, ViwSiz)

                Tra.Commit()

            End Using

        End Using

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppSupport.AppUseBlu)

        ZomScl.Text = CDbl(Application.GetSystemVariable("VIEWSIZE")).ToString("0.00")

        Using Application.DocumentManager.MdiActiveDocument.LockDocument

            Using Tra As Transaction = ActDbs.TransactionManager.StartTransaction

                WrkDic = CoresInDrawing()

                If WrkDic.Count > 0 Then

                    For Each Kvp As KeyValuePair(Of String, ObjectId) In WrkDic

                        CorLst.Items.Add(Kvp.Key)

                    Next

                    ' Sorting only reorders the display, because the lookup goes by the entry's
                    ' text rather than its index.
                    CorLst.Sorted = True

                End If

                Tra.Commit()

            End Using

        End Using

    End Sub

    Private Sub SclCur_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SclCur.Click

        ZomScl.Text = CDbl(Application.GetSystemVariable("VIEWSIZE")).ToString("0.00")

    End Sub

End Class
