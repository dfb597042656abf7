Imports System.IO
Imports DotNetSupp

''' <summary>
''' Shows the points of one point file in a grid, read by PointFile in the format its extension
''' names, with the count and the extents the file covers. Nothing is added to the drawing.
''' </summary>
Public Class PntFileView

    ''' <summary>
    ''' Help key passed to ShowHelp; it is the command name.
    ''' </summary>
    Private ObjKey As String = "PntFilVue"

    'Constructor
    Sub New()
        'Instantiate Windows Form Designer
        '-----------------------------------
        InitializeComponent()
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown

        'Close form if escape key
        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)

        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        ' Without KeyPreview the form's KeyDown never sees keys pressed while a child control has
        ' focus, so Escape would not close the dialog.
        Me.KeyPreview = True

    End Sub

    Private Sub InpSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InpSel.Click

        Using DlgSelect As New OpenFileDialog
            DlgSelect.Filter = GenSystem.ExtFilters(PntImportFilters)
            DlgSelect.Title = "Select Point File"
            ' On cancel the previous path is kept.
            If DlgSelect.ShowDialog = DialogResult.OK Then InpFil.Text = DlgSelect.FileName
        End Using

    End Sub

    ''' <summary>
    ''' Every change of the path rereads the file, so the grid always shows the file named.
    ''' </summary>
    Private Sub InpFil_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InpFil.TextChanged

        PntGrd.Rows.Clear()
        StaLbl.Text = ""

        If Not File.Exists(InpFil.Text) Then Exit Sub

        Dim PntFil As New PointFile
        PntFil.Import(InpFil.Text)

        If PntFil.IsValid = False OrElse PntFil.SurveyPoints.Count = 0 Then
            StaLbl.Text = "No Points Read [" & InpFil.Text & "]"
            Exit Sub
        End If

        Dim PntLst As List(Of SurveyPoint) = PntFil.SurveyPoints
        Points.FillGrid(PntGrd, PntLst)

        ' PointFile keeps easting in X, northing in Y and elevation in Z.
        Dim FilExt As Autodesk.AutoCAD.DatabaseServices.Extents3d = PntFil.Extents
        StaLbl.Text = String.Format("Points: {0}  Northing: {1:0.000} - {2:0.000}  Easting: {3:0.000} - {4:0.000}  Elevation: {5:0.000} - {6:0.000}",
                                    PntLst.Count,
                                    FilExt.MinPoint.Y, FilExt.MaxPoint.Y,
                                    FilExt.MinPoint.X, FilExt.MaxPoint.X,
                                    FilExt.MinPoint.Z, FilExt.MaxPoint.Z)

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.Copy(PntGrd)
    End Sub

    Private Sub TbrBro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        SupExtDataGrid.SendToBrowser(PntGrd)
    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        SupExtDataGrid.SendToFile(PntGrd)
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

End Class
