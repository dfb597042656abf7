Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports DotNetSupp

''' <summary>
''' Reads a point file and adds its points to the drawing as COGO points, optionally into a
''' point group (an existing one from the list or a new name typed in).
''' </summary>
Public Class PntFileImport

    ''' <summary>
    ''' Help key passed to ShowHelp; it is the command name.
    ''' </summary>
    Private ObjKey As String = "PntFilImp"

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

        Using ATrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim GrpBts As List(Of String) = Points.GroupNames

            If GrpBts.Count > 0 Then GrpLst.Items.AddRange(GrpBts.ToArray)

            ATrans.Commit()

        End Using

        Me.KeyPreview = True

    End Sub

    Private Sub InpSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InpSel.Click

        Using DlgSelect As New OpenFileDialog
            DlgSelect.Filter = GenSystem.ExtFilters(PntImportFilters)
            DlgSelect.Title = "Select Point File"
            If DlgSelect.ShowDialog = DialogResult.OK Then InpFil.Text = DlgSelect.FileName
        End Using

    End Sub

    ''' <summary>
    ''' The grid previews the points the import will add.
    ''' </summary>
    Private Sub InpFil_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InpFil.TextChanged

        PntGrd.Rows.Clear()
        StaLbl.Text = ""

        If Not File.Exists(InpFil.Text) Then Exit Sub

        Dim PntLst As List(Of SurveyPoint) = PntFileRead(InpFil.Text)

        If PntLst.Count > 0 Then
            Points.FillGrid(PntGrd, PntLst)
            StaLbl.Text = "Points: " & PntLst.Count.ToString
        Else
            StaLbl.Text = "No Points Read [" & InpFil.Text & "]"
        End If

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        If GenStrings.IsValid(InpFil.Text) = False Then Exit Sub

        'Read file
        '---------
        Dim PntLst As List(Of SurveyPoint) = PntFileRead(InpFil.Text)

        If PntLst.Count = 0 Then
            StaLbl.Text = "No Points Read [" & InpFil.Text & "]"
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Reading [" & InpFil.Text & "]", True)
            Exit Sub
        End If

        'Add points to drawing
        '---------------------
        Dim AddOid As List(Of ObjectId)

        Using ATrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            ' Points.Add updates a point whose number already stands in the drawing, and puts
            ' the points in the group when one is named.
            AddOid = Points.Add(PntLst, False, GrpLst.Text.Trim)

            ATrans.Commit()

        End Using

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & AddOid.Count.ToString & ") Points Imported.", True)

        Me.Close()

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

End Class
