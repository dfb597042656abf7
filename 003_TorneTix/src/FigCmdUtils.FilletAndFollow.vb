' Runs two editor commands on polyline-like figures. Fillet stores the radius and middle ordinate,
' sets FILLETRAD and handles each selected object by kind. Lightweight polylines go to the
' built-in FILLET Polyline option. 3D polylines and multilines are split into temporary lines,
' filleted pair by pair, and rebuilt from lines plus tessellated arcs through GenFigures.SetData.
' Follow takes a figure and an entry and exit vertex picked with Endpoint snap, collects the
' vertices between them in walking order, and passes each one to PumpPntString. OSMODE is restored
' on every exit after it is changed.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Module FigCmdUtils

    Public Sub Fillet()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Set only when a lightweight polyline went through the FILLET command path, so the prompt
        ' is restored once at the end.
        Dim bRot As Boolean = False
        ' Registry subkey under C3DTools where the radius and middle ordinate are remembered
        ' between runs.
        Dim bReg As String = "FigVtxFil"

        Dim acTyp As New List(Of TypedValue)
        ' "POLYLINE" also admits heavyweight 2D polylines, but they match no branch in the
        ' classification loop and are skipped.
        acTyp.Add(New TypedValue(DxfCode.Start, "POLYLINE,LWPOLYLINE,MLINE"))
        Dim acSel As SelectionFilter = New SelectionFilter(acTyp.ToArray())

        Dim acRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(acSel)

        If acRes.Status <> PromptStatus.OK Then Exit Sub

        Dim oIds As New List(Of ObjectId)(acRes.Value.GetObjectIds)

        Dim acPrp As New PromptDoubleOptions(vbCrLf & "DS> Fillet Radius:")
        acPrp.AllowNone = True
        ' Offers the last stored radius, or 1.0 when nothing has been stored yet.
        acPrp.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools", bReg, "FilRad", 1.0)

        Dim acRst As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(acPrp)

        If acRst.Status <> PromptStatus.OK Then Exit Sub

        Dim acPrp1 As New PromptDoubleOptions(vbCrLf & "DS> Middle Ordinate:")
        acPrp1.AllowNone = True
        acPrp1.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools", bReg, "MidOrd", 0.1)

        Dim acRst1 As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(acPrp1)

        If acRst1.Status <> PromptStatus.OK Then Exit Sub

        ' Values are saved only after both prompts succeed, so cancelling the second prompt keeps
        ' the old stored pair.
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", bReg, "FilRad", acRst.Value)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", bReg, "MidOrd", acRst1.Value)

        ' The built-in FILLET calls below read FILLETRAD, so both processing paths use the entered
        ' radius.
        Application.SetSystemVariable("FILLETRAD", acRst.Value)

        Dim oDic As New Dictionary(Of ObjectId, String)

        Using acTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            For Each oId As ObjectId In oIds
                Dim acEnt As Entity = DirectCast(oId.GetObject(OpenMode.ForWrite), Entity)
                If TypeOf acEnt Is Mline Then
                    ' Each tag must match a Case label below exactly, including its spelling.
                    oDic.Add(oId, "MulitLine2D")
                ElseIf TypeOf acEnt Is Polyline Then
                    oDic.Add(oId, "Polyline2D")
                ElseIf TypeOf acEnt Is Polyline3d Then
                    oDic.Add(oId, "Polyline3D")
                End If
            Next oId
            acTrs.Commit()
        End Using

        ' Sized to the whole selection, but bumped only once per classified object.
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", oIds.Count)

        For Each oDcr As KeyValuePair(Of ObjectId, String) In oDic

            Select Case oDcr.Value  'type

                Case "Polyline2D"

                    ' Echo is suppressed while FILLET runs and is set back to 1 afterwards, not to
                    ' its earlier value.
                    Application.SetSystemVariable("CMDECHO", 0)

                    Using acBuf As New ResultBuffer
                        acBuf.Add(New TypedValue(LispDataType.Text, "_FILLET"))
                        ' The Polyline option fillets every corner of the polyline in one command
                        ' call.
                        acBuf.Add(New TypedValue(LispDataType.Text, "_P"))
                        acBuf.Add(New TypedValue(LispDataType.ObjectId, oDcr.Key))
                        SupExtEditor.RunCommand(acBuf)
                    End Using

                    Application.SetSystemVariable("CMDECHO", 1)

                    bRot = True

                Case "Polyline3D", "MulitLine2D"

                    Dim acArcs As New List(Of Arc)
                    Dim acLins As New List(Of Line)

                    Dim oLst As List(Of ObjectId)

                    Dim acPly As Entity

                    Dim acPts As List(Of Point3d)

                    Using acTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                        acPly = DirectCast(oDcr.Key.GetObject(OpenMode.ForRead), Entity)

                        acPts = SupExtEntity.Points(acPly, 0.0)

                        ' Repeating the first point makes the segment loop also create the closing
                        ' segment.
                        If SupExtEntity.IsClosed(acPly) = True Then
                            acPts.Add(acPts(0))
                        End If

                        ' Creates one temporary line per consecutive point pair, for example 4
                        ' closed vertices, giving 5 points and 4 lines.
                        For pcnt As Integer = 0 To acPts.Count - 2
                            Dim oLin As Line = CType(SupExtBlockRec.AddLine(SupExtEditor.ActSpc, acPts(pcnt + 0), acPts(pcnt + 1)).GetObject(OpenMode.ForWrite), Line)
                            acLins.Add(oLin)
                        Next pcnt

                        acTrs.Commit()
                    End Using

                    ' Fillets line k with line k+1, so 4 lines give 3 FILLET calls; FILLET trims
                    ' the line ends in place.
                    For lcnt As Integer = 0 To acLins.Count - 2

                        Dim acLn1 As Line = acLins(lcnt + 0)
                        Dim acLn2 As Line = acLins(lcnt + 1)

                        Dim bErr As Integer = 0

                        Using acBuf As New ResultBuffer
                            acBuf.Add(New TypedValue(LispDataType.Text, "_FILLET"))
                            acBuf.Add(New TypedValue(LispDataType.ObjectId, acLn1.ObjectId))
                            acBuf.Add(New TypedValue(LispDataType.ObjectId, acLn2.ObjectId))
                            bErr = SupExtEditor.RunCommand(acBuf)
                        End Using

                        ' On success, the new arc is taken to be the last entity in model space;
                        ' if that entity is not an Arc, this corner gets no arc.
                        If bErr = RTNORM Then
                            Using acTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                                Dim acSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                                Dim bId As ObjectId = ObjectId.Null

                                For Each oId As ObjectId In acSpc
                                    bId = oId
                                Next

                                Dim acEnt As Entity = bId.GetObject(OpenMode.ForRead)

                                If TypeOf acEnt Is Arc Then
                                    Dim acArc As Arc = CType(acEnt, Arc)
                                    acArcs.Add(acArc)
                                End If

                                acTrs.Commit()
                            End Using

                        End If

                    Next lcnt

                    oLst = New List(Of ObjectId)

                    ' Lines and arcs are reopened in a new transaction because the earlier
                    ' references came from committed transactions, and FILLET has since changed
                    ' the line endpoints.
                    Using acTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                        Dim acPly1 As Entity = DirectCast(oDcr.Key.GetObject(OpenMode.ForRead), Entity)
                        For icnt As Integer = 0 To acLins.Count - 1
                            acLins(icnt) = DirectCast(acTrs.GetObject(acLins(icnt).ObjectId, OpenMode.ForRead), Line)
                        Next icnt
                        For icnt As Integer = 0 To acArcs.Count - 1
                            acArcs(icnt) = DirectCast(acTrs.GetObject(acArcs(icnt).ObjectId, OpenMode.ForRead), Arc)
                        Next icnt
                        ' Vertices are built in line order: start, end, then the points of any arc
                        ' touching that end. Adjacent entries therefore nearly coincide, for
                        ' example a trimmed line end and its arc start.
                        Dim acVrt As New List(Of Vertex3d)
                        For Each acLn As Line In acLins
                            acVrt.Add(New Vertex3d(acLn.StartPoint))
                            acVrt.Add(New Vertex3d(acLn.EndPoint))
                            For fcnt As Integer = 0 To acArcs.Count - 1
                                If SupExtPoint3d.FuzzEquals(acArcs(fcnt).StartPoint, acLn.EndPoint, True) Then
                                    Dim acArc3d As New CircularArc3d(acArcs(fcnt).StartPoint,
                                        SupExtArc.MidPoint(acArcs(fcnt)), acArcs(fcnt).EndPoint)
                                    ' The arc starts at this line's end, so its points are taken
                                    ' in their own order, using the entered middle ordinate.
                                    For Each acPnt As Point3d In ExtCircularArc.Points(acArc3d, acRst1.Value)
                                        acVrt.Add(New Vertex3d(acPnt))
                                    Next acPnt
                                    ' Collected arcs and lines are erased only after the vertex
                                    ' list has been handed over.
                                    oLst.Add(acArcs(fcnt).ObjectId)
                                    Exit For
                                ElseIf SupExtPoint3d.FuzzEquals(acArcs(fcnt).EndPoint, acLn.EndPoint, True) Then
                                    Dim acArc3d As New CircularArc3d(acArcs(fcnt).StartPoint,
                                        SupExtArc.MidPoint(acArcs(fcnt)), acArcs(fcnt).EndPoint)
                                    For Each acPnt As Point3d In SupExtPoint3d.Reversed(ExtCircularArc.Points(acArc3d, acRst1.Value))
                                        acVrt.Add(New Vertex3d(acPnt))
                                    Next acPnt
                                    oLst.Add(acArcs(fcnt).ObjectId)
                                    Exit For
                                End If
                            Next fcnt
                            ' Each temporary line is queued for erasure whether or not an arc was
                            ' found at its end.
                            oLst.Add(acLn.ObjectId)
                        Next acLn
                        ' The original figure, opened for read, and the assembled vertex list go
                        ' to SetData before the temporaries are erased.
                        GenFigures.SetData(acPly1, acVrt)
                        SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, oLst)
                        acTrs.Commit()
                    End Using

                Case Else

            End Select

            ' Bumped once per classified object, whichever branch ran.
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

        Next oDcr

        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

        ' Only the FILLET command path needs the prompt restored.
        If bRot = True Then
            SupExtEditor.ShowPrompt(SupExtEditor.ActEdt)
        End If

    End Sub

    Public Sub Follow()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim acPrp As New PromptEntityOptions(vbCrLf & "DS> Select Figure:")
        Dim acRst As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(acPrp)

        If acRst.Status <> PromptStatus.OK Then Exit Sub

        ' Saved so every exit after the OSMODE change below can restore it; value 1 is Endpoint
        ' snap.
        Dim iCrr As Short = CShort(Application.GetSystemVariable("OSMODE"))

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Osnap set to EndPoint ...", True)

        Application.SetSystemVariable("OSMODE", 1)

        Dim acPrp1 As New PromptPointOptions(vbCrLf & "DS> Figure Entry Point:")
        Dim acRst1 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(acPrp1)

        ' Cancelling the entry point restores the snap before leaving.
        If acRst1.Status <> PromptStatus.OK Then
            Application.SetSystemVariable("OSMODE", iCrr)
            Exit Sub
        End If

        ' Temporary marker of size 10, removed by DrawClear at the end.
        SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, acRst1.Value, 10)

        Dim acPrp2 As New PromptPointOptions(vbCrLf & "DS> Figure Exit Point:")
        Dim acRst2 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(acPrp2)

        If acRst2.Status = PromptStatus.OK Then

            SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, acRst2.Value, 10)

            Dim acPts As New List(Of Point3d)

            Using SupExtEditor.ActDoc.LockDocument()

                Using acTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                    ' Rounding to 4 decimals and dropping Z lets picked points match vertices
                    ' despite tiny floating-point or elevation differences.
                    Dim p0 As Point2d = SupExtPoint3d.To2D(SupExtPoint3d.Rounded(acRst1.Value, 4))
                    Dim p1 As Point2d = SupExtPoint3d.To2D(SupExtPoint3d.Rounded(acRst2.Value, 4))

                    Dim i0 As Integer = -1
                    Dim i1 As Integer = -1

                    Dim acEnt As Entity = DirectCast(acRst.ObjectId.GetObject(OpenMode.ForRead), Entity)

                    Try
                        Dim acVrt As List(Of Point3d) = SupExtTransform.GetPoints(acRst.ObjectId)
                        If acVrt.Count > 0 Then
                            ' The last vertex matching a point wins. Because of ElseIf, entry and
                            ' exit at the same vertex set only i0, so no points are found.
                            For vcnt As Integer = 0 To acVrt.Count - 1
                                Dim pr As Point2d = SupExtPoint3d.To2D(SupExtPoint3d.Rounded(acVrt(vcnt), 4))
                                If pr.Equals(p0) Then
                                    i0 = vcnt
                                ElseIf pr.Equals(p1) Then
                                    i1 = vcnt
                                End If
                            Next vcnt

                            ' Both ends must have matched, otherwise nothing is collected.
                            If i0 > -1 AndAlso i1 > -1 Then

                                ' Walks forward or backward so points run from entry to exit, for
                                ' example i0=5 and i1=2 give vertices 5, 4, 3, 2 inclusive.
                                If i1 > i0 Then
                                    For rcnt As Integer = i0 To i1
                                        acPts.Add(acVrt(rcnt))
                                    Next rcnt
                                ElseIf i0 > i1 Then
                                    For rcnt As Integer = i0 To i1 Step -1
                                        acPts.Add(acVrt(rcnt))
                                    Next rcnt
                                End If

                            End If

                        End If
                    Finally
                        If acEnt IsNot Nothing Then
                            acEnt.Dispose()
                        End If
                    End Try

                    acTrs.Commit()
                End Using

            End Using

            ' Empty when either point matched no vertex or both matched the same vertex.
            If acPts.Count > 0 Then

                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Following (" & acRst.ObjectId.ObjectClass.Name &
                ") Object (" & acPts.Count & ") Total Points.", True)

                For Each acPnt As Point3d In acPts
                    ' A False result stops the loop after an error message, and the remaining
                    ' points are not sent.
                    If SupExtEditor.PumpPntString(SupExtEditor.ActEdt, acPnt) = False Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error pushing point information " &
                            "into command !!!", True)
                        Exit For
                    End If
                Next acPnt

            Else

                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Could not find figure entry/exit points !!!", True)

            End If

        End If

        ' Reached both on success and when the exit prompt is cancelled.
        Application.SetSystemVariable("OSMODE", iCrr)

        ' Clears the triangle markers drawn at the picked points.
        SupExtEditor.DrawClear(SupExtEditor.ActEdt)

    End Sub

End Module
