Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp
Partial Public Module SurCmdUtils
    ''' <summary>
    ''' Samples the elevation of a chosen TIN or grid surface on a regular grid over a picked
    ''' rectangle. It adds the samples to model space as one quad SubDMesh, optionally with text
    ''' labels at the cell centres. All prompts and entity creation run inside one transaction,
    ''' which is committed even when a later prompt is cancelled.
    ''' </summary>
    Public Sub DrawMesh()
        SetCommandHelp(ActEdt, "")
        Dim pneOpt As PromptEntityOptions = New PromptEntityOptions(vbLf + "DS> Select Surface: ")
        pneOpt.SetRejectMessage(vbLf + "DS> Selection Error !")
        pneOpt.AddAllowedClass(GetType(TinSurface), True)
        pneOpt.AddAllowedClass(GetType(GridSurface), True)
        Dim perResult As PromptEntityResult = ActEdt.GetEntity(pneOpt)
        If perResult.Status <> PromptStatus.OK Then
            Return
        End If
        Dim oSurID As ObjectId = perResult.ObjectId
        Dim dbsCur As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim blnDelObj As Boolean = CBool(IIf(Application.GetSystemVariable("DELOBJ") = 0, False, True))
        Using tr As Transaction = dbsCur.TransactionManager.StartTransaction
            ' The block table is opened through the ObjectId rather than the transaction, and only
            ' model space is written to. Every new entity goes to model space.
            Dim blktbl As BlockTable = CType(dbsCur.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
            Dim oBTR As BlockTableRecord = CType(tr.GetObject(blktbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim oSur As Surface = CType(tr.GetObject(oSurID, OpenMode.ForRead), Surface)
            Dim pdoOpt As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf + "DS> Grid Interval")
            pdoOpt.AllowZero = False
            pdoOpt.AllowNegative = False
            pdoOpt.AllowNone = True
            ' The last interval used is kept in the registry under the same keys written below, so
            ' it becomes the next default; 50 is used when nothing is stored yet.
            pdoOpt.DefaultValue = GenRegistry.RegGetValue("C3DTools", "SurDrwMes", "CelSiz", 50.0R)
            Dim pdoResult As PromptDoubleResult = ActEdt.GetDistance(pdoOpt)
            If pdoResult.Status = PromptStatus.OK Then
                Dim dblRes As Double = pdoResult.Value
                GenRegistry.RegPutValue("C3DTools", "SurDrwMes", "CelSiz", dblRes)
                ' The current snap state is saved first so it can be restored after the corner
                ' picks, whether those picks succeed or are cancelled.
                Dim shrSnapMode As Short = CType(Application.GetSystemVariable("SNAPMODE"), Short)
                Dim p2dSnapUnit As Point2d = CType(Application.GetSystemVariable("SNAPUNIT"), Point2d)
                Application.SetSystemVariable("SNAPMODE", CShort(1))
                ' Snap spacing equals the grid interval, so both picked corners land on multiples
                ' of the interval and the grid lines line up between runs.
                Application.SetSystemVariable("SNAPUNIT", New Point2d(dblRes, dblRes))
                If shrSnapMode = 0 Then
                    EchoString(ActEdt, "DS> SnapMode Temporarily Turned On ...", True)
                End If
                Dim ppoSelOpt As PromptPointOptions = New PromptPointOptions(vbCrLf + "DS> First Corner:")
                Dim pprSelResult As PromptPointResult = ActEdt.GetPoint(ppoSelOpt)
                If pprSelResult.Status = PromptStatus.OK Then
                    Dim pcoCorOpt As PromptCornerOptions = New PromptCornerOptions(vbCrLf + "DS> Other Corner:", pprSelResult.Value)
                    Dim pprCorResult As PromptPointResult = ActEdt.GetCorner(pcoCorOpt)
                    If pprCorResult.Status = PromptStatus.OK Then
                        ' Feeding both picks into an Extents3d orders them, so the corners can be
                        ' picked in any direction and MinPoint is always the lower-left.
                        Dim extSele As Extents3d = New Extents3d()
                        extSele.AddPoint(pprSelResult.Value)
                        extSele.AddPoint(pprCorResult.Value)
                        Dim p3dMin As Point3d = extSele.MinPoint
                        Dim p3dMax As Point3d = extSele.MaxPoint
                        Dim pkoLabOpt As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf + "DS> Label Option ")
                        pkoLabOpt.Keywords.Add("Average")
                        pkoLabOpt.Keywords.Add("None")
                        pkoLabOpt.Keywords.Default = "None"
                        pkoLabOpt.AllowNone = True
                        Dim prsLabValues As PromptResult = ActEdt.GetKeywords(pkoLabOpt)
                        Dim int32Points As Int32Collection = New Int32Collection()
                        Dim pnt3dCollection As Point3dCollection = New Point3dCollection()
                        ' CInt rounds to the nearest integer. For example, with an interval of 50
                        ' and a height of 205, 4.1 + 1 gives 5 rows at Y offsets 0 to 200. A
                        ' height of 230 gives 5.6, which rounds to 6 rows and reaches offset 250.
                        Dim intPntRow As Integer = CInt((p3dMax.Y - p3dMin.Y) / dblRes + 1)
                        Dim intPntCol As Integer = CInt((p3dMax.X - p3dMin.X) / dblRes + 1)
                        ' VB array bounds are upper indices, so this holds rows 0..intPntRow and
                        ' columns 0..intPntCol. The i+1 and j+1 reads in the labelling loop stay
                        ' in range.
                        Dim dblValues(intPntRow, intPntCol) As Double
                        Dim p3sY As Double = p3dMin.Y
                        ProgressInit(ActEdt, "Evaluating:", intPntRow)
                        ' Points are added row by row from the bottom, X varying fastest. The
                        ' vertex for row i, column j therefore has index j + i * intPntCol, which
                        ' the face list below relies on.
                        For i As Integer = 0 To intPntRow - 1 Step 1
                            Dim p3sX As Double = p3dMin.X
                            For j As Integer = 0 To intPntCol - 1 Step 1
                                Dim dblValue As Double = 0.0R
                                Try
                                    ' If the lookup throws, for example when the point lies
                                    ' outside the surface, the elevation stays 0. The mesh still
                                    ' gets a vertex there, so the point count always equals rows
                                    ' times columns.
                                    dblValue = oSur.FindElevationAtXY(p3sX, p3sY)
                                Catch exError As Exception
                                End Try
                                dblValues(i, j) = dblValue
                                pnt3dCollection.Add(New Point3d(p3sX, p3sY, dblValue))
                                p3sX += dblRes
                            Next
                            p3sY += dblRes
                            ProgressBump(ActEdt)
                        Next
                        ProgressStop(ActEdt)
                        ' Each cell between adjacent rows and columns becomes one face, written as
                        ' a count of 4 followed by four vertex indices. For intPntCol = 5, cell
                        ' i=0, j=0 gives 4, 0, 5, 6, 1: lower-left, upper-left, upper-right,
                        ' lower-right.
                        For i As Integer = 0 To intPntRow - 2 Step 1
                            For j As Integer = 0 To intPntCol - 2 Step 1
                                int32Points.Add(4)
                                int32Points.Add(j + 0 + i * intPntCol)
                                int32Points.Add(j + 0 + (i + 1) * intPntCol)
                                int32Points.Add(j + 1 + (i + 1) * intPntCol)
                                int32Points.Add(j + 1 + i * intPntCol)
                            Next
                        Next
                        Using subMeshDr As SubDMesh = New SubDMesh()
                            subMeshDr.SetDatabaseDefaults()
                            ' The last argument is the smoothing level; 0 keeps the faces flat on
                            ' the sampled points.
                            subMeshDr.SetSubDMesh(pnt3dCollection, int32Points, 0)
                            oBTR.AppendEntity(subMeshDr)
                            tr.AddNewlyCreatedDBObject(subMeshDr, True)
                        End Using
                        ' The label choice was asked before sampling, but it is only acted on now.
                        ' A cancelled or empty answer skips labelling, while the mesh is still
                        ' created.
                        If prsLabValues.Status = PromptStatus.OK Then
                            Select Case prsLabValues.StringResult.ToUpper
                                Case "AVERAGE"
                                    Dim dblPrec As Integer = CType(Application.GetSystemVariable("LUPREC"), Integer)
                                    ' LUPREC sets the decimals of the label text. For example,
                                    ' LUPREC 2 gives format "f2", so 12.3456 is shown as 12.35.
                                    Dim strFormat As String = "f" + dblPrec.ToString
                                    For i As Integer = 0 To intPntRow - 2 Step 1
                                        For j As Integer = 0 To intPntCol - 2 Step 1
                                            Dim numCot As Integer = 0
                                            Dim sumDblValues As Double = 0.0R
                                            Dim zValue0 As Double = dblValues(i + 0, j + 0)
                                            Dim zValue1 As Double = dblValues(i + 1, j + 0)
                                            Dim zValue2 As Double = dblValues(i + 1, j + 1)
                                            Dim zValue3 As Double = dblValues(i + 0, j + 1)
                                            ' Only corners above zero count toward the average.
                                            ' Failed lookups stored as 0 and any zero or negative
                                            ' elevations are left out. A cell whose four corners
                                            ' are all at or below zero gets no label.
                                            If zValue0 > 0.0 Then
                                                sumDblValues += zValue0
                                                numCot += 1
                                            End If
                                            If zValue1 > 0.0 Then
                                                sumDblValues += zValue1
                                                numCot += 1
                                            End If
                                            If zValue2 > 0.0 Then
                                                sumDblValues += zValue2
                                                numCot += 1
                                            End If
                                            If zValue3 > 0.0 Then
                                                sumDblValues += zValue3
                                                numCot += 1
                                            End If
                                            If numCot > 0 Then
                                                Dim aveValues As Double = sumDblValues / GenInteger.ToDouble(numCot)
                                                ' The label sits at the centre of the cell. For
                                                ' example, j=2 with interval 50 puts it at min X +
                                                ' 125. Its Z is set to the average, so the text
                                                ' floats at that height.
                                                Dim p3dX As Double = p3dMin.X + j * dblRes + dblRes * 0.5R
                                                Dim p3dY As Double = p3dMin.Y + i * dblRes + dblRes * 0.5R
                                                Using mtxDr As MText = New MText()
                                                    mtxDr.SetDatabaseDefaults()
                                                    mtxDr.Attachment = AttachmentPoint.MiddleCenter
                                                    mtxDr.Location = New Point3d(p3dX, p3dY, aveValues)
                                                    mtxDr.Contents = aveValues.ToString(strFormat)
                                                    oBTR.AppendEntity(mtxDr)
                                                    tr.AddNewlyCreatedDBObject(mtxDr, True)
                                                End Using
                                            End If
                                        Next
                                    Next
                                Case "NONE"
                            End Select
                        End If
                    End If
                End If
                ' This restore runs for every path after a valid interval, including cancelled
                ' corner picks. It does not run when the interval prompt itself is cancelled,
                ' because snap was never changed in that case.
                Application.SetSystemVariable("SNAPUNIT", p2dSnapUnit)
                Application.SetSystemVariable("SNAPMODE", shrSnapMode)
            End If
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Removes from a chosen TIN surface every triangle edge longer than a user-given length. The
    ''' surface is then rebuilt, and its snapshot too if it has one. The option keyword and the
    ''' length are both remembered in the registry as defaults for the next run.
    ''' </summary>
    Public Sub EdgeProcess()
        SetCommandHelp(ActEdt, "")
        Dim pneOpt As PromptEntityOptions = New PromptEntityOptions(vbLf + "DS> Select Surface: ")
        pneOpt.SetRejectMessage(vbLf + "DS> Selection Error !")
        pneOpt.AddAllowedClass(GetType(TinSurface), True)
        Dim perResult As PromptEntityResult = ActEdt.GetEntity(pneOpt)
        If perResult.Status <> PromptStatus.OK Then
            Return
        End If

        Dim pkoOpt As PromptKeywordOptions = New PromptKeywordOptions(vbLf + "DS> Option:")
        pkoOpt.Keywords.Add("Delete")
        ' The stored keyword becomes the default answer; "Delete" is used when nothing is stored
        ' yet.
        pkoOpt.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", "SurEdgPrc", "KeyOpt", "Delete"))
        Dim prsResult As PromptResult = ActEdt.GetKeywords(pkoOpt)
        If prsResult.Status <> PromptStatus.OK Then
            Return
        End If
        GenRegistry.RegPutValue("C3DTools", "SurEdgPrc", "KeyOpt", prsResult.StringResult)

        ' The match is case-sensitive on the stored keyword string. Any other result falls through
        ' without doing anything.
        Select Case prsResult.StringResult
            Case "Delete"
                Dim pdoOpt As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf + "DS> Maximum Length:")
                ' With no stored value the default is 0, so accepting it selects every edge of
                ' positive length.
                pdoOpt.DefaultValue = GenRegistry.RegGetValue("C3DTools", "SurEdgPrc", "MaxLen", 0.0R)
                Dim pdoResult As PromptDoubleResult = ActEdt.GetDistance(pdoOpt)
                If pdoResult.Status <> PromptStatus.OK Then
                    Return
                End If
                ' Timing starts after the prompts are answered, so the elapsed time printed at the
                ' end covers scanning, deletion, rebuild and commit, not user input.
                Dim sysTime As DateTime = Now()
                Dim dblMaxLength As Double = pdoResult.Value
                Dim oEdges As List(Of TinSurfaceEdge) = New List(Of TinSurfaceEdge)()
                GenRegistry.RegPutValue("C3DTools", "SurEdgPrc", "MaxLen", dblMaxLength)
                Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim oObjId As ObjectId = perResult.ObjectId
                    Dim oSur As TinSurface = CType(oObjId.GetObject(OpenMode.ForRead), TinSurface)
                    ' The progress bar counts triangles, not edges, because each triangle is
                    ' checked once per loop pass.
                    ProgressInit(ActEdt, "Evaluating:", oSur.Triangles.Count())
                    For Each oTriangle As TinSurfaceTriangle In oSur.Triangles
                        ' Each triangle tests its three edges by the 3D distance between their end
                        ' vertices, so elevation differences add to the length. Only edges
                        ' strictly longer than the limit are collected.
                        If oTriangle.Edge1.Vertex1.Location.DistanceTo(oTriangle.Edge1.Vertex2.Location) > dblMaxLength Then
                            ' Neighbouring triangles can report the same edge, and the Contains
                            ' check skips an edge that is already listed. Each check scans the
                            ' whole list.
                            If Not oEdges.Contains(oTriangle.Edge1) Then
                                oEdges.Add(oTriangle.Edge1)
                            End If
                        End If
                        If oTriangle.Edge2.Vertex1.Location.DistanceTo(oTriangle.Edge2.Vertex2.Location) > dblMaxLength Then
                            If Not oEdges.Contains(oTriangle.Edge2) Then
                                oEdges.Add(oTriangle.Edge2)
                            End If
                        End If
                        If oTriangle.Edge3.Vertex1.Location.DistanceTo(oTriangle.Edge3.Vertex2.Location) > dblMaxLength Then
                            If Not oEdges.Contains(oTriangle.Edge3) Then
                                oEdges.Add(oTriangle.Edge3)
                            End If
                        End If
                        ProgressBump(ActEdt)
                    Next
                    ProgressStop(ActEdt)
                    EchoString(ActEdt, "DS> Deleting (" + CStr(oEdges.Count) + ") Edges ... ", False)
                    ' DoEvents lets the message show before the deletion, which can take some time
                    ' on large surfaces.
                    GenSystem.DoEvents()
                    oSur.DeleteLines(oEdges)
                    ' The surface is rebuilt after the lines are removed so its triangulation
                    ' reflects the deletion. A snapshot, if present, is rebuilt as well so it
                    ' matches the edited surface.
                    oSur.Rebuild()
                    If oSur.HasSnapshot Then
                        oSur.RebuildSnapshot()
                    End If
                    EchoString(ActEdt, "DS> Deleting (" + CStr(oEdges.Count) + ") Edges, Done.", True)
                    GenSystem.DoEvents()
                    EchoString(ActEdt, "DS> Committing Transaction ... ", False)
                    GenSystem.DoEvents()
                    tr.Commit()
                    ' The elapsed time is printed with three decimals, for example 3.2 seconds
                    ' shows as "3.200 Seconds".
                    EchoString(ActEdt, "DS> Committing Transaction ... " + Now.Subtract(sysTime).TotalSeconds.ToString("0.000 Seconds"), True)
                    GenSystem.DoEvents()
                End Using
        End Select
    End Sub

End Module
