' Two Civil 3D surface commands. DrawMesh samples a picked TIN or grid surface on a square grid
' over a picked rectangle and builds a model-space subdivision mesh of quad faces from those
' samples. It can also label each grid cell with the average of its corner elevations. EdgeProcess
' deletes every TIN surface edge longer than a given length and then rebuilds the surface. Both
' commands take their prompt defaults from values stored under C3DTools in GenRegistry and save
' the accepted answers back. Each does its database work inside one transaction that is committed
' at the end.
Option Explicit On
Option Compare Binary
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Partial Public Module SurCmdUtils


    Sub DrawMesh()
        SetCommandHelp(ActEdt, "")
        Dim peOpt As New PromptEntityOptions(vbLf & "DS> Select Surface: ")
        '---
        peOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        peOpt.AddAllowedClass(GetType(TinSurface), True)
        peOpt.AddAllowedClass(GetType(GridSurface), True)
        Dim peRes As PromptEntityResult = ActEdt.GetEntity(peOpt)
        If peRes.Status <> PromptStatus.OK Then Exit Sub
        '---
        Dim rEntId As ObjectId : rEntId = peRes.ObjectId
        Dim rDbs As Database = DocumentManager.MdiActiveDocument.Database
        Dim rDelObj As Boolean = CBool(IIf(GetSystemVariable("DELOBJ") = 0, False, True))
        '---
        Dim rTrans As Transaction = rDbs.TransactionManager.StartTransaction
        Using rTrans
            Dim rBltTbl As BlockTable = DirectCast(rDbs.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
            Dim rBltTblRcd As BlockTableRecord = DirectCast(rTrans.GetObject((rBltTbl(BlockTableRecord.ModelSpace)), OpenMode.ForWrite), BlockTableRecord)
            Dim rSur As Autodesk.Civil.DatabaseServices.Surface = DirectCast(rTrans.GetObject(rEntId, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
            Dim pdOpt As New PromptDistanceOptions(vbCrLf & "DS> Grid Interval")
            '---
            pdOpt.AllowZero = False
            pdOpt.AllowNegative = False
            pdOpt.AllowNone = True
            ' The default interval is the last value saved under SurDrwMes/CelSiz, or 50 when none
            ' is stored. AllowNone lets Enter accept it, and zero or negative intervals are
            ' refused, so the divisions below never divide by zero.
            pdOpt.DefaultValue = CDbl(GenRegistry.RegGetValue("C3DTools", "SurDrwMes", "CelSiz", 50.0))
            Dim pdRes As PromptDoubleResult = ActEdt.GetDistance(pdOpt)
            If pdRes.Status = PromptStatus.OK Then
                '---
                Dim rCellSize As Double : rCellSize = pdRes.Value
                GenRegistry.RegPutValue("C3DTools", "SurDrwMes", "CelSiz", rCellSize)
                ' SNAPMODE and SNAPUNIT are saved here and put back after the corner and label
                ' steps, so the corner picks snap to multiples of the cell size only while this
                ' command runs.
                Dim rSnapMode As Short = CShort(GetSystemVariable("SNAPMODE"))
                Dim rSnapUnit As Point2d = CType(GetSystemVariable("SNAPUNIT"), Point2d)
                SetSystemVariable("SNAPMODE", CShort(1))
                SetSystemVariable("SNAPUNIT", New Point2d(rCellSize, rCellSize))
                If rSnapMode = 0 Then EchoString(ActEdt, "DS> SnapMode Temporarily Turned On ...", True)
                Dim ppOpt As New PromptPointOptions(vbCrLf & "DS> First Corner:")
                Dim ppRes As PromptPointResult = ActEdt.GetPoint(ppOpt)
                If ppRes.Status = PromptStatus.OK Then
                    '---
                    Dim pcOpt As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", ppRes.Value)
                    Dim pcRes As PromptPointResult = ActEdt.GetCorner(pcOpt)
                    If pcRes.Status = PromptStatus.OK Then
                        '---
                        Dim rExt As Extents3d = New Extents3d
                        rExt.AddPoint(ppRes.Value)
                        rExt.AddPoint(pcRes.Value)
                        Dim rMinPt As Point3d = rExt.MinPoint
                        Dim rMaxPt As Point3d = rExt.MaxPoint
                        Dim pkOpt As New PromptKeywordOptions(vbCrLf & "DS> Label Option ")
                        pkOpt.Keywords.Add("Average")
                        pkOpt.Keywords.Add("None")
                        pkOpt.Keywords.Default = "None"
                        pkOpt.AllowNone = True
                        Dim pkRes As PromptResult = ActEdt.GetKeywords(pkOpt)
                        Dim rFac As New Int32Collection
                        Dim r3DPts As New Point3dCollection
                        ' CInt rounds rather than truncates. For example, a Y span of 220 with
                        ' cell size 50 gives 4.4 + 1 = 5.4, which becomes 5 rows at Y offsets 0,
                        ' 50, 100, 150 and 200. A span of 230 gives 5.6, which becomes 6 rows, so
                        ' the last row can sample beyond the picked corner.
                        Dim rNumRow As Integer = CInt((rMaxPt.Y - rMinPt.Y) / rCellSize + 1)
                        Dim rNumCol As Integer = CInt((rMaxPt.X - rMinPt.X) / rCellSize + 1)
                        ' Keeps each sample's elevation, or NaN where evaluation failed, so the
                        ' label pass can tell a missing corner from a real elevation of zero.
                        Dim rDblAryTmp(,) As Double = New Double(rNumRow, rNumCol) {}
                        Dim rCrtY As Double = rMinPt.Y
                        ProgressInit(ActEdt, "Evaluating:", rNumRow)
                        ' Samples are added row by row from the bottom, with X varying fastest, so
                        ' the sample at row j and column i has index j * rNumCol + i in r3DPts.
                        ' The face indices below depend on this order.
                        For j As Integer = 0 To (rNumRow - 1)
                            Dim rCrtX As Double = rMinPt.X
                            For i As Integer = 0 To (rNumCol - 1)
                                ' Points where FindElevationAtXY throws, such as off the surface,
                                ' keep an elevation of 0 in the mesh and are left out of the labels.
                                Dim rSurElv As Double = 0.0
                                Try
                                    rSurElv = rSur.FindElevationAtXY(rCrtX, rCrtY)
                                    rDblAryTmp(j, i) = rSurElv
                                Catch ex As Exception
                                    rDblAryTmp(j, i) = Double.NaN
                                End Try
                                r3DPts.Add(New Point3d(rCrtX, rCrtY, rSurElv))
                                rCrtX = rCrtX + rCellSize
                            Next
                            rCrtY = rCrtY + rCellSize
                            ProgressBump(ActEdt)
                        Next
                        ProgressStop(ActEdt)
                        '---
                        For j As Integer = 0 To (rNumRow - 2)
                            For i As Integer = 0 To (rNumCol - 2)
                                rFac.Add(4)
                                rFac.Add(i + 0 + (j + 0) * rNumCol)
                                rFac.Add(i + 0 + (j + 1) * rNumCol)
                                rFac.Add(i + 1 + (j + 1) * rNumCol)
                                rFac.Add(i + 1 + (j + 0) * rNumCol)
                            Next
                        Next
                        Using rMsh As New SubDMesh
                            rMsh.SetDatabaseDefaults()
                            ' SetSubDMesh reads the face list as repeated groups of a count
                            ' followed by that many indices. A smoothing level of 0 keeps the mesh
                            ' on the sampled points.
                            rMsh.SetSubDMesh(r3DPts, rFac, 0)
                            rBltTblRcd.AppendEntity(rMsh)
                            rTrans.AddNewlyCreatedDBObject(rMsh, True)
                        End Using
                        ' Labels are added only when the keyword prompt returns OK with the
                        ' Average keyword. ToUpper makes the match independent of the case of the
                        ' returned keyword.
                        If pkRes.Status = PromptStatus.OK Then
                            Select Case pkRes.StringResult.ToUpper
                                Case "AVERAGE"
                                    Dim rLUPREC As Int32 = CInt(GetSystemVariable("LUPREC"))
                                    ' Labels use fixed-point format at the drawing's linear
                                    ' precision. For example, LUPREC 3 gives "f3", which shows
                                    ' 12.34567 as 12.346.
                                    Dim rFrmMt As String = "f" & rLUPREC.ToString
                                    Dim rCelCnt As Integer
                                    Dim rCnrVal As Double
                                    Dim rSte00 As Double
                                    Dim rSte01 As Double
                                    Dim rSte10 As Double
                                    Dim rSte11 As Double
                                    Dim rLblEle As Double
                                    Dim rLblXCrd As Double
                                    Dim rLblYCrd As Double
                                    '---
                                    For j As Integer = 0 To (rNumRow - 2)
                                        For i As Integer = 0 To (rNumCol - 2)
                                            rCelCnt = 0
                                            rCnrVal = 0.0
                                            '---
                                            rSte00 = rDblAryTmp(j + 0, i + 0)
                                            rSte10 = rDblAryTmp(j + 1, i + 0)
                                            rSte11 = rDblAryTmp(j + 1, i + 1)
                                            rSte01 = rDblAryTmp(j + 0, i + 1)
                                            '---
                                            If Not Double.IsNaN(rSte00) Then
                                                rCnrVal = rCnrVal + rSte00 : rCelCnt = rCelCnt + 1
                                            End If
                                            If Not Double.IsNaN(rSte10) Then
                                                rCnrVal = rCnrVal + rSte10 : rCelCnt = rCelCnt + 1
                                            End If
                                            If Not Double.IsNaN(rSte11) Then
                                                rCnrVal = rCnrVal + rSte11 : rCelCnt = rCelCnt + 1
                                            End If
                                            If Not Double.IsNaN(rSte01) Then
                                                rCnrVal = rCnrVal + rSte01 : rCelCnt = rCelCnt + 1
                                            End If
                                            '---
                                            If rCelCnt > 0 Then
                                                rLblEle = rCnrVal / GenInteger.ToDouble(rCelCnt)
                                                ' Labels sit at the cell centre. With min X 1000,
                                                ' cell size 50 and i = 2, the label X is 1000 + 100
                                                ' + 25 = 1125.
                                                rLblXCrd = rMinPt.X + (i * rCellSize) + (rCellSize * 0.5)
                                                rLblYCrd = rMinPt.Y + (j * rCellSize) + (rCellSize * 0.5)
                                                Using rMtex As New MText
                                                    rMtex.SetDatabaseDefaults()
                                                    rMtex.Attachment = AttachmentPoint.MiddleCenter
                                                    ' The label's Z is the averaged elevation, so in 3D
                                                    ' views each label sits at the cell's mean height.
                                                    rMtex.Location = New Point3d(rLblXCrd, rLblYCrd, rLblEle)
                                                    rMtex.Contents = rLblEle.ToString(rFrmMt)
                                                    rBltTblRcd.AppendEntity(rMtex)
                                                    rTrans.AddNewlyCreatedDBObject(rMtex, True)
                                                End Using
                                            End If
                                        Next
                                    Next
                            End Select
                        End If
                    End If
                End If
                ' The settings are restored inside the interval branch, so they are put back
                ' whether the corner or keyword prompts succeed or are cancelled.
                SetSystemVariable("SNAPUNIT", rSnapUnit)
                SetSystemVariable("SNAPMODE", rSnapMode)
            End If
            ' The transaction is committed even when a later prompt was cancelled. In that case it
            ' has added nothing.
            rTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Only TIN surfaces can be picked here, because edge deletion works on TinSurface edges.
    ''' </summary>
    Sub EdgeProcess()
        SetCommandHelp(ActEdt, "")
        Dim peOpt As New PromptEntityOptions(vbLf & "DS> Select Surface: ")
        '---
        peOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        peOpt.AddAllowedClass(GetType(TinSurface), True)
        Dim peRes As PromptEntityResult = ActEdt.GetEntity(peOpt)
        If peRes.Status <> PromptStatus.OK Then Exit Sub
        '---
        Dim pkOpt As New PromptKeywordOptions(vbLf & "DS> Option:")
        pkOpt.Keywords.Add("Delete")
        ' Delete is the only keyword. Its default comes from the last saved choice, or Delete when
        ' none is stored.
        pkOpt.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", "SurEdgPrc", "KeyOpt", "Delete"))
        Dim pkRes As PromptResult = ActEdt.GetKeywords(pkOpt)
        If pkRes.Status <> PromptStatus.OK Then Exit Sub
        '---
        GenRegistry.RegPutValue("C3DTools", "SurEdgPrc", "KeyOpt", pkRes.StringResult)
        ' This match is case-sensitive against the keyword text returned by GetKeywords.
        Select Case pkRes.StringResult
            Case "Delete"
                Dim pdOpt As New PromptDistanceOptions(vbCrLf & "DS> Maximum Length:")
                ' The default maximum length is the last value saved, or 0 when none is stored.
                ' Unlike DrawMesh, zero and negative values are not refused here.
                pdOpt.DefaultValue = CDbl(GenRegistry.RegGetValue("C3DTools", "SurEdgPrc", "MaxLen", 0.0))
                Dim pdRes As PromptDoubleResult = ActEdt.GetDistance(pdOpt)
                If pdRes.Status <> PromptStatus.OK Then Exit Sub
                '---
                Dim rNowDat As Date = Now
                Dim rDelEdg As New List(Of TinSurfaceEdge)
                GenRegistry.RegPutValue("C3DTools", "SurEdgPrc", "MaxLen", pdRes.Value)
                Dim rTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                Using rTrans
                    Dim rEntId As ObjectId = peRes.ObjectId
                    Dim rTinSur As TinSurface = DirectCast(rEntId.GetObject(OpenMode.ForWrite), TinSurface)
                    ' The progress bar advances once per triangle, matching the count given here.
                    ProgressInit(ActEdt, "Evaluating:", rTinSur.Triangles.Count)
                    For Each rSurTri As TinSurfaceTriangle In rTinSur.Triangles
                        ' An edge is listed only when its 3D length is strictly greater than the
                        ' limit. List.Contains skips an edge already in the list, so an edge met
                        ' again from a neighbouring triangle is not added twice.
                        If rSurTri.Edge1.Vertex1.Location.DistanceTo(rSurTri.Edge1.Vertex2.Location) > pdRes.Value AndAlso Not rDelEdg.Contains(rSurTri.Edge1) Then rDelEdg.Add(rSurTri.Edge1)
                        If rSurTri.Edge2.Vertex1.Location.DistanceTo(rSurTri.Edge2.Vertex2.Location) > pdRes.Value AndAlso Not rDelEdg.Contains(rSurTri.Edge2) Then rDelEdg.Add(rSurTri.Edge2)
                        If rSurTri.Edge3.Vertex1.Location.DistanceTo(rSurTri.Edge3.Vertex2.Location) > pdRes.Value AndAlso Not rDelEdg.Contains(rSurTri.Edge3) Then rDelEdg.Add(rSurTri.Edge3)
                        ProgressBump(ActEdt)
                    Next
                    ProgressStop(ActEdt)
                    EchoString(ActEdt, "DS> Deleting (" & rDelEdg.Count & ") Edges ... ", False) : GenSystem.DoEvents()
                    ' DeleteLines removes the collected edges, and Rebuild then recomputes the
                    ' surface. When the surface has a snapshot, the snapshot is rebuilt as well.
                    rTinSur.DeleteLines(rDelEdg)
                    rTinSur.Rebuild()
                    If rTinSur.HasSnapshot Then rTinSur.RebuildSnapshot()
                    EchoString(ActEdt, "DS> Deleting (" & rDelEdg.Count & ") Edges, Done.", True) : GenSystem.DoEvents()
                    EchoString(ActEdt, "DS> Committing Transaction ... ", False) : GenSystem.DoEvents()
                    rTrans.Commit()
                    ' The elapsed time is shown in seconds with three decimals. For example, 2.5
                    ' seconds prints as 2.500 Seconds.
                    EchoString(ActEdt, "DS> Committing Transaction ... " & Now.Subtract(rNowDat).TotalSeconds.ToString("0.000 Seconds"), True) : GenSystem.DoEvents()
                End Using
        End Select
    End Sub
End Module
