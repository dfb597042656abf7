Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Figure subdivide (FigSubDiv): divides a closed figure into a number of equal-area parts by
''' lines parallel to a reference line, slid across the figure perpendicular to it (the area per
''' part and the perpendicular direction as FigCmdUtils.DivideNumber works them out). The dividing
''' lines are drawn as lines clipped to the figure and the area of each part is listed.
''' </summary>
Public Class FigSubdivide

    Private ObjKey As String = "FigSubDiv"
    Private FigOid As ObjectId = ObjectId.Null
    Private RefOid As ObjectId = ObjectId.Null

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        DivCnt.Value = GenRegistry.RegGetValue("C3DTools", ObjKey, "DivCnt", 2)
        Accept.Enabled = False
    End Sub

    Private Sub FigSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FigSel.Click
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim EntRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(New PromptEntityOptions(vbLf & "DS> Select Closed Figure:"))
        If EntRes.Status = PromptStatus.OK Then SetFigure(EntRes.ObjectId)
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    Private Sub RefSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefSel.Click
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim EntOpt As New PromptEntityOptions(vbLf & "DS> Select Line:")
        EntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        EntOpt.AddAllowedClass(GetType(Line), True)
        Dim EntRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(EntOpt)
        If EntRes.Status = PromptStatus.OK Then SetReference(EntRes.ObjectId)
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    ''' <summary>
    ''' Takes the figure to divide; only a closed figure is accepted.
    ''' </summary>
    Friend Sub SetFigure(ByVal NewOid As ObjectId)
        Using CurTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            If SupExtEntity.IsClosed(CurTrs.GetObject(NewOid, OpenMode.ForRead)) Then
                FigOid = NewOid
                FigRes.Text = "Figure " & NewOid.Handle.ToString
            Else
                MsgBox("The Figure Must Be Closed", MsgBoxStyle.Exclamation, Me.Text)
            End If
        End Using
        Accept.Enabled = Not FigOid.IsNull And Not RefOid.IsNull
    End Sub

    Friend Sub SetReference(ByVal NewOid As ObjectId)
        RefOid = NewOid
        RefRes.Text = "Line " & NewOid.Handle.ToString
        Accept.Enabled = Not FigOid.IsNull And Not RefOid.IsNull
    End Sub

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim PrtCnt As Integer = CInt(DivCnt.Value)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DivCnt", PrtCnt)
        ResGrd.Rows.Clear()
        Using CurTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim FigEnt As Entity = CurTrs.GetObject(FigOid, OpenMode.ForRead)
            Dim RefLin As Line = CurTrs.GetObject(RefOid, OpenMode.ForRead)
            ' Arcs are followed by points 0.1 apart, so the outline is a polygon.
            Dim BndPts As New List(Of Point2d)
            For Each BndPnt As Point3d In SupExtEntity.Points(FigEnt, 0.1)
                BndPts.Add(New Point2d(BndPnt.X, BndPnt.Y))
            Next
            If BndPts.Count > 1 AndAlso BndPts(0).IsEqualTo(BndPts(BndPts.Count - 1)) Then BndPts.RemoveAt(BndPts.Count - 1)
            Dim LinVec As New Vector2d(RefLin.EndPoint.X - RefLin.StartPoint.X, RefLin.EndPoint.Y - RefLin.StartPoint.Y)
            If BndPts.Count < 3 Or LinVec.Length = 0.0# Then
                MsgBox("Invalid Figure Or Line", MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If
            LinVec = LinVec.GetNormal
            ' Dividing lines keep the reference direction and slide along its perpendicular.
            Dim NrmVec As Vector2d = LinVec.GetPerpendicularVector
            Dim TotAre As Double = AreaBelow(BndPts, NrmVec, Double.MaxValue)
            Dim PrtAre As Double = GenDouble.DivideBy(TotAre, PrtCnt)
            AreVal.Text = PrtAre.ToString("0.000")

            Dim MinPos As Double = Double.MaxValue, MaxPos As Double = Double.MinValue
            For Each BndPnt As Point2d In BndPts
                MinPos = Math.Min(MinPos, BndPnt.GetAsVector.DotProduct(NrmVec))
                MaxPos = Math.Max(MaxPos, BndPnt.GetAsVector.DotProduct(NrmVec))
            Next

            Dim MdlSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            Dim PrvAre As Double = 0.0#
            For PrtInd As Integer = 1 To PrtCnt - 1
                ' Bisection on the position of the line until the area on its low side is the
                ' running target.
                Dim LowPos As Double = MinPos, HigPos As Double = MaxPos, CutPos As Double
                For IteInd As Integer = 1 To 100
                    CutPos = (LowPos + HigPos) / 2.0#
                    If AreaBelow(BndPts, NrmVec, CutPos) < PrtAre * PrtInd Then LowPos = CutPos Else HigPos = CutPos
                Next
                Dim CutAre As Double = AreaBelow(BndPts, NrmVec, CutPos)
                ResGrd.Rows.Add(PrtInd, Math.Round(CutAre - PrvAre, 3))
                PrvAre = CutAre
                ' The crossings of the line with the outline, in order along it, pair up into the
                ' pieces inside the figure.
                Dim CrsLst As New List(Of Point2d)
                For BndInd As Integer = 0 To BndPts.Count - 1
                    Dim BegPnt As Point2d = BndPts(BndInd), EndPnt As Point2d = BndPts((BndInd + 1) Mod BndPts.Count)
                    Dim BegPos As Double = BegPnt.GetAsVector.DotProduct(NrmVec) - CutPos
                    Dim EndPos As Double = EndPnt.GetAsVector.DotProduct(NrmVec) - CutPos
                    If (BegPos < 0.0# And EndPos >= 0.0#) Or (BegPos >= 0.0# And EndPos < 0.0#) Then
                        CrsLst.Add(BegPnt + (EndPnt - BegPnt) * (BegPos / (BegPos - EndPos)))
                    End If
                Next
                CrsLst.Sort(Function(A, B) A.GetAsVector.DotProduct(LinVec).CompareTo(B.GetAsVector.DotProduct(LinVec)))
                For CrsInd As Integer = 0 To CrsLst.Count - 2 Step 2
                    Dim CutLin As New Line(New Point3d(CrsLst(CrsInd).X, CrsLst(CrsInd).Y, 0.0#), New Point3d(CrsLst(CrsInd + 1).X, CrsLst(CrsInd + 1).Y, 0.0#))
                    CutLin.SetDatabaseDefaults()
                    MdlSpc.AppendEntity(CutLin)
                    CurTrs.AddNewlyCreatedDBObject(CutLin, True)
                Next
            Next
            ResGrd.Rows.Add(PrtCnt, Math.Round(TotAre - PrvAre, 3))
            CurTrs.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Area of the part of the polygon whose position along NrmVec is at most CutPos (the polygon
    ''' clipped to that half plane).
    ''' </summary>
    Private Shared Function AreaBelow(ByVal BndPts As List(Of Point2d), ByVal NrmVec As Vector2d, ByVal CutPos As Double) As Double
        Dim ClpPts As New List(Of Point2d)
        For BndInd As Integer = 0 To BndPts.Count - 1
            Dim BegPnt As Point2d = BndPts(BndInd), EndPnt As Point2d = BndPts((BndInd + 1) Mod BndPts.Count)
            Dim BegPos As Double = BegPnt.GetAsVector.DotProduct(NrmVec) - CutPos
            Dim EndPos As Double = EndPnt.GetAsVector.DotProduct(NrmVec) - CutPos
            If BegPos <= 0.0# Then ClpPts.Add(BegPnt)
            If (BegPos < 0.0# And EndPos > 0.0#) Or (BegPos > 0.0# And EndPos < 0.0#) Then
                ClpPts.Add(BegPnt + (EndPnt - BegPnt) * (BegPos / (BegPos - EndPos)))
            End If
        Next
        Dim AreSum As Double = 0.0#
        For ClpInd As Integer = 0 To ClpPts.Count - 1
            Dim NxtPnt As Point2d = ClpPts((ClpInd + 1) Mod ClpPts.Count)
            AreSum += ClpPts(ClpInd).X * NxtPnt.Y - NxtPnt.X * ClpPts(ClpInd).Y
        Next
        Return Math.Abs(AreSum) / 2.0#
    End Function

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

End Class
