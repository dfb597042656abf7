Imports DotNetSupp
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Reads a CSV sheet, lets the user pick the coordinate columns and the system they are in, and
''' adds a point (with its name as text) for each row, moved into the drawing's system.
''' </summary>
Public Class PrjExcelParse

    ''' <summary>
    ''' Key passed to ShowHelp to pick this form's help topic.
    ''' </summary>
    Private ObjKey As String = "PrjExlPrc"
    ''' <summary>
    ''' Holds the last CSV read; FilRed_Click replaces it, and Accept_Click reads its rows.
    ''' </summary>
    Private WrkDat As New DataTable

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' X and Y columns are required, and Z and name are optional.
        If XCol.SelectedIndex < 0 Or YCol.SelectedIndex < 0 Then Exit Sub
        Dim SrcPts As New List(Of Point3d), SrcNam As New List(Of String)
        For Each DatRow As DataRow In WrkDat.Rows
            ' ZCol and NamCol start with "(none)", so their column index is SelectedIndex - 1;
            ' with columns E,N,H, choosing "H" gives index 3 and column 2. XCol and YCol map
            ' directly.
            Dim ZVal As Double = If(ZCol.SelectedIndex > 0, GenStrings.ToDouble(DatRow(ZCol.SelectedIndex - 1).ToString), 0.0)
            SrcPts.Add(New Point3d(GenStrings.ToDouble(DatRow(XCol.SelectedIndex).ToString), GenStrings.ToDouble(DatRow(YCol.SelectedIndex).ToString), ZVal))
            ' Names are kept in step with the points, one per row and empty when no name column is
            ' chosen, so both lists can share an index.
            SrcNam.Add(If(NamCol.SelectedIndex > 0, DatRow(NamCol.SelectedIndex - 1).ToString, ""))
        Next
        ' All rows are moved in one call from the chosen system into the drawing's; the result is
        ' read by the same index as SrcNam below.
        Dim DwgPts As List(Of Point3d) = Project.TransformPoints(SysNam.Text, Project.DwgCodeGet, SrcPts)
        Using DocLck = ActDoc.LockDocument
            Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ModRec As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
                ' Loops by index because points and names are parallel lists.
                For PntIdx = 0 To DwgPts.Count - 1
                    Using AcPnt As New DBPoint(DwgPts(PntIdx))
                        AcPnt.SetDatabaseDefaults()
                        ModRec.AppendEntity(AcPnt) : AcTrans.AddNewlyCreatedDBObject(AcPnt, True)
                    End Using
                    ' Rows without a name get a point only; named rows also get text at the same
                    ' position with the drawing's default text settings.
                    If GenStrings.IsValid(SrcNam(PntIdx)) Then
                        Using AcTxt As New DBText
                            AcTxt.SetDatabaseDefaults()
                            AcTxt.Position = DwgPts(PntIdx) : AcTxt.TextString = SrcNam(PntIdx)
                            ModRec.AppendEntity(AcTxt) : AcTrans.AddNewlyCreatedDBObject(AcTxt, True)
                        End Using
                    End If
                Next
                ' A single commit adds all points and texts together.
                AcTrans.Commit()
            End Using
        End Using
        ' The count is of points only, not of the texts.
        EchoString(ActEdt, "DS> Points Added: " & DwgPts.Count.ToString, True)
        Me.Close()

    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub FilRed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilRed.Click

        ' Columns of the sheet fill the choices; Z and name may be left at (none)

        WrkDat = New DataTable
        ' A fresh table, so columns from an earlier file do not remain.
        GenDataTable.LoadCSV(WrkDat, FilNam.Text)
        ' Clears every box so reading again does not duplicate entries.
        For Each ColBox In {XCol, YCol, ZCol, NamCol}
            ColBox.Items.Clear()
        Next
        ' "(none)" is added before the columns, which gives Z and name their offset of one.
        ZCol.Items.Add("(none)") : NamCol.Items.Add("(none)")
        For Each DatCol As DataColumn In WrkDat.Columns
            For Each ColBox In {XCol, YCol, ZCol, NamCol}
                ColBox.Items.Add(DatCol.ColumnName)
            Next
        Next
        ' In a single-line If both assignments are conditional, so a one-column sheet leaves X and
        ' Y unselected and Accept does nothing.
        If WrkDat.Columns.Count > 1 Then XCol.SelectedIndex = 0 : YCol.SelectedIndex = 1
        ' Z and name default to "(none)".
        ZCol.SelectedIndex = 0 : NamCol.SelectedIndex = 0

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        ' The source system starts from Project.GeoSys.
        SysNam.Text = Project.GeoSys

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    Private Sub SrcSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcSel.Click

        ' The picker is seeded with the current name, and an invalid result leaves that name
        ' unchanged.
        Dim CrdSys As String = Project.SelectSystem(SysNam.Text)
        If GenStrings.IsValid(CrdSys) Then SysNam.Text = CrdSys

    End Sub

End Class
