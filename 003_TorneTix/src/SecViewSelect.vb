Imports Autodesk.AutoCAD.DatabaseServices
Imports DotNetSupp

''' <summary>
''' Palette: lists the drawing's section views; picking one (or stepping with Previous/Next)
''' zooms to it and shows its offset and elevation range. Refresh reads the views again.
''' </summary>
Public Class SecViewSelect

    Private VueLstDat As New List(Of ComSections.SectViewData)

    ''' <summary>Reads every section view of the drawing into the list, in name order.</summary>
    Public Sub LoadViews()
        VueLst.Items.Clear()
        VueDat.Text = ""
        Using TmTrs As Transaction = ActDbs.TransactionManager.StartTransaction
            VueLstDat = ComSections.ViewGetSelection(True).OrderBy(Function(V) V.NamStr).ToList
        End Using
        For Each VueRec As ComSections.SectViewData In VueLstDat
            VueLst.Items.Add(VueRec.NamStr)
        Next
    End Sub

    Private Sub SecViewSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        LoadViews()
    End Sub

    Private Sub VueLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles VueLst.SelectedIndexChanged
        If VueLst.SelectedIndex < 0 Then Exit Sub
        Dim VueRec As ComSections.SectViewData = VueLstDat(VueLst.SelectedIndex)
        VueDat.Text = "Offsets " & VueRec.OfsLft.ToString("0.00") & " > " & VueRec.OfsRgt.ToString("0.00") &
                      ", Elevations " & VueRec.ElvMin.ToString("0.00") & " > " & VueRec.ElvMax.ToString("0.00")
        ZoomWindow(ActEdt, VueRec.GeoMin, VueRec.GeoMax, 10)
    End Sub

    Private Sub VueNxt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VueNxt.Click
        If VueLst.SelectedIndex < VueLst.Items.Count - 1 Then VueLst.SelectedIndex += 1
    End Sub

    Private Sub VuePrv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VuePrv.Click
        If VueLst.SelectedIndex > 0 Then VueLst.SelectedIndex -= 1
    End Sub

    Private Sub VueRef_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VueRef.Click
        LoadViews()
    End Sub

End Class
