Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Figure content count (FigConCnt): for each chosen closed figure, counts the block references
''' (by block name), points (COGO and drawing points) and texts of model space whose insertion
''' point lies inside it in plan. One result row per figure and object kind found.
''' </summary>
Public Class FigContentCount

    Private ObjKey As String = "FigConCnt"
    Private FigDic As New Dictionary(Of String, ObjectId)

    ''' <summary>
    ''' Restores the three kind check boxes from the registry, defaulting to blocks and points on
    ''' and texts off, then lists the figures and keeps their ids in FigDic for CntGen_Click.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        CntBlk.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "CntBlk", True)
        CntPnt.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "CntPnt", True)
        CntTxt.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "CntTxt", False)
        ' Only closed figures can contain anything.
        Using CurTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            For Each KvpFig As KeyValuePair(Of String, ObjectId) In FigSumReport.FigureList()
                ' Each figure is opened only for reading inside the transaction; figures that fail
                ' IsClosed are left out of both FigDic and the list, so they can never be counted.
                If SupExtEntity.IsClosed(CurTrs.GetObject(KvpFig.Value, OpenMode.ForRead)) Then
                    FigDic.Add(KvpFig.Key, KvpFig.Value)
                    FigLst.Items.Add(KvpFig.Key)
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Saves the check box states under the same registry keys that MainForm_Load reads, so the
    ''' next opening starts with the same kinds chosen.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("C3DTools", ObjKey, "CntBlk", CntBlk.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "CntPnt", CntPnt.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "CntTxt", CntTxt.Checked)
    End Sub

    ''' <summary>
    ''' One handler for both buttons: when sender is FigAll every item is selected, otherwise every
    ''' item is deselected.
    ''' </summary>
    Private Sub FigAllNon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FigAll.Click, FigNon.Click
        For ItmInd As Integer = 0 To FigLst.Items.Count - 1
            FigLst.SetSelected(ItmInd, sender Is FigAll)
        Next
    End Sub

    Private Sub CntGen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CntGen.Click
        ' The grid is cleared before the selection check, so an empty selection also leaves no
        ' rows from an earlier run.
        ResGrd.Rows.Clear()
        If FigLst.SelectedItems.Count = 0 Then
            MsgBox("No Figures Selected", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        Using CurTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' The insertion points of model space are read once, each with the name it is counted
            ' under.
            Dim ObjLst As New List(Of KeyValuePair(Of String, Point3d))
            Dim MdlSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForRead)
            For Each ObjOid As ObjectId In MdlSpc
                Dim ObjEnt As Entity = CurTrs.GetObject(ObjOid, OpenMode.ForRead)
                ' The ElseIf chain puts each entity under at most one name; blocks are grouped by
                ' their block name, so two references named "Tree" both go under "Block: Tree",
                ' while COGO and drawing points share "Points" and single-line and multiline texts
                ' share "Texts".
                If CntBlk.Checked AndAlso TypeOf ObjEnt Is BlockReference Then
                    ObjLst.Add(New KeyValuePair(Of String, Point3d)("Block: " & CType(ObjEnt, BlockReference).Name, CType(ObjEnt, BlockReference).Position))
                ElseIf CntPnt.Checked AndAlso TypeOf ObjEnt Is Autodesk.Civil.DatabaseServices.CogoPoint Then
                    ObjLst.Add(New KeyValuePair(Of String, Point3d)("Points", CType(ObjEnt, Autodesk.Civil.DatabaseServices.CogoPoint).Location))
                ElseIf CntPnt.Checked AndAlso TypeOf ObjEnt Is DBPoint Then
                    ObjLst.Add(New KeyValuePair(Of String, Point3d)("Points", CType(ObjEnt, DBPoint).Position))
                ElseIf CntTxt.Checked AndAlso TypeOf ObjEnt Is DBText Then
                    ObjLst.Add(New KeyValuePair(Of String, Point3d)("Texts", CType(ObjEnt, DBText).Position))
                ElseIf CntTxt.Checked AndAlso TypeOf ObjEnt Is MText Then
                    ObjLst.Add(New KeyValuePair(Of String, Point3d)("Texts", CType(ObjEnt, MText).Location))
                End If
            Next
            ' Every collected position is tested against every selected figure, so an object lying
            ' inside two overlapping figures is counted once for each of them.
            For Each FigKey As String In FigLst.SelectedItems
                Dim FigEnt As Entity = CurTrs.GetObject(FigDic(FigKey), OpenMode.ForRead)
                ' Arcs are followed by points 0.1 apart, so the outline is a polygon.
                Dim BndPts As List(Of Point3d) = SupExtEntity.Points(FigEnt, 0.1)
                Dim CntDic As New SortedDictionary(Of String, Integer)
                For Each ObjKvp As KeyValuePair(Of String, Point3d) In ObjLst
                    If SupExtPoint3d.Encloses(BndPts, ObjKvp.Value) Then
                        ' Example: three points and one block named "Tree" inside a figure give
                        ' CntDic entries "Block: Tree" = 1 and "Points" = 3, and the sorted
                        ' dictionary puts the rows in name order.
                        If CntDic.ContainsKey(ObjKvp.Key) Then CntDic(ObjKvp.Key) += 1 Else CntDic.Add(ObjKvp.Key, 1)
                    End If
                Next
                ' Only kinds found inside get a row, so a figure that contains nothing adds no
                ' rows at all.
                For Each CntKvp As KeyValuePair(Of String, Integer) In CntDic
                    ResGrd.Rows.Add(FigKey, CntKvp.Key, CntKvp.Value)
                Next
            Next
        End Using
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

End Class
