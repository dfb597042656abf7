Imports DotNetSupp
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

''' <summary>
''' Lists the systems, in the drawing units, whose extents hold a coordinate; the chosen one can be
''' assigned to the drawing.
''' </summary>
Public Class PrjFindSystem

    ''' <summary>
    ''' Key passed to ShowHelp to pick this form's help topic.
    ''' </summary>
    Private ObjKey As String = "PrjFndSys"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        If SysLst.SelectedItem IsNot Nothing Then
            ' The selected list text is the system name assigned; with no selection the form stays
            ' open.
            Project.DwgCodeSet(CStr(SysLst.SelectedItem))
            Me.Close()
        End If

    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub FndSys_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FndSys.Click

        ' The list and description are cleared so each search starts fresh.
        SysLst.Items.Clear() : SysDes.Text = ""
        Dim ChkPnt As New Point3d(GenStrings.ToDouble(CrdX.Text), GenStrings.ToDouble(CrdY.Text), 0.0)
        ' INSUNITS is cast to UnitsValue and passed with the point, so the search can match the
        ' drawing's units.
        Dim DwgUni As UnitsValue = CType(CInt(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("INSUNITS")), UnitsValue)
        ' Each system name that FindSystems returns becomes one list entry.
        For Each SysNam In Project.FindSystems(ChkPnt, DwgUni)
            SysLst.Items.Add(SysNam)
        Next

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

    End Sub

    Private Sub PntSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PntSel.Click

        ' Hidden during the pick and shown again whatever its outcome.
        Me.Hide()
        Dim PntRes As PromptPointResult = ActEdt.GetPoint(vbLf & "Point: ")
        Me.Show()
        If PntRes.Status = PromptStatus.OK Then
            CrdX.Text = PntRes.Value.X.ToString
            CrdY.Text = PntRes.Value.Y.ToString
            ' The search runs at once for the picked point; the handler ignores its arguments.
            FndSys_Click(Nothing, Nothing)
        End If

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    Private Sub SysLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SysLst.SelectedIndexChanged

        SysDes.Text = ""
        ' Cleared first, so a lost selection leaves no old description.
        If SysLst.SelectedItem IsNot Nothing Then SysDes.Text = Project.DisplayDescription(Project.SystemDetails(CStr(SysLst.SelectedItem)))

    End Sub

End Class
