Imports DotNetSupp
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

''' <summary>
''' Lists picked points with their drawing coordinates and their coordinates in the alternate
''' system (AppAltSys); the list can be written to a CSV file.
''' </summary>
Public Class PrjAltList

    ''' <summary>
    ''' Key handed to ShowHelp to open this command's help topic.
    ''' </summary>
    Private ObjKey As String = "PrjAltLst"

    ''' <summary>
    ''' AddPoint appends one row: a running number, the drawing X, Y and Z with three decimals, and
    ''' then the alternate X and Y, with AppAltDec decimals for a projected system and eight
    ''' decimals otherwise.
    ''' </summary>
    Public Sub AddPoint(DwgPnt As Point3d)
        Dim AltPnt As Point3d = Project.TransformPoint(Project.DwgCodeGet, AppAltSys, DwgPnt)
        Dim DecFmt As String = "F" & AppAltDec.ToString
        ' The number is the row count before the add plus one, so numbering restarts at 1 after
        ' LstClr.
        CrdGrd.Rows.Add(CrdGrd.Rows.Count + 1, DwgPnt.X.ToString("F3"), DwgPnt.Y.ToString("F3"), DwgPnt.Z.ToString("F3"),
                        AltPnt.X.ToString(IIf(Project.IsProjected(AppAltSys), DecFmt, "F8")), AltPnt.Y.ToString(IIf(Project.IsProjected(AppAltSys), DecFmt, "F8")))
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub LstClr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstClr.Click

        CrdGrd.Rows.Clear()

    End Sub

    Private Sub LstExp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstExp.Click

        ' An empty path does nothing; an existing file is overwritten, with the header line first
        ' and then one comma-joined line per grid row.
        If GenStrings.IsInvalid(ExpFil.Text) Then Exit Sub
        Using OutWrt As New IO.StreamWriter(ExpFil.Text)
            OutWrt.WriteLine(String.Join(",", CrdGrd.Columns.Cast(Of DataGridViewColumn).Select(Function(C) C.HeaderText)))
            For Each GrdRow As DataGridViewRow In CrdGrd.Rows
                OutWrt.WriteLine(String.Join(",", GrdRow.Cells.Cast(Of DataGridViewCell).Select(Function(C) CStr(C.Value))))
            Next
        End Using

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        ' Columns are rebuilt on every load; their headers carry the alternate system name (for
        ' example "<system> X"), and their names are the headers with spaces removed.
        CrdGrd.Columns.Clear()
        For Each ColNam In {"Number", "X", "Y", "Z", AppAltSys & " X", AppAltSys & " Y"}
            CrdGrd.Columns.Add(ColNam.Replace(" ", ""), ColNam)
        Next

    End Sub

    Private Sub PntSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PntSel.Click

        ' The form stays hidden while points are picked; any result other than OK, such as Esc or
        ' Enter, ends the loop and shows the form again.
        Me.Hide()
        Do
            Dim PntRes As PromptPointResult = ActEdt.GetPoint(vbLf & "Point: ")
            If PntRes.Status <> PromptStatus.OK Then Exit Do
            AddPoint(PntRes.Value)
        Loop
        Me.Show()

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

End Class
