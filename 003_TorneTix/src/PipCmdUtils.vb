' Provides interactive pipe-network commands and a cursor-hover handler that shows pipe and
' structure details. Connect chains the plan geometry of the selected pipes in order and builds a
' feature line from each pipe's elevations at a chosen reference. SegmentProps applies one
' diameter or one slope to every selected pipe. QuickEdit repeatedly takes a pick on a pipe or its
' profile-view part and turns the pick position into a percent of length. Bands of 0–14.9, 15–85
' and 85.1–100 percent choose whether it edits the start invert, the grade or the end invert; it
' then adjusts the sumps of connected structures. PipeHoverCallBack uses the same bands to draw
' markers and tooltips, and is attached only while QuickEdit runs.
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp
Imports Entity = Autodesk.AutoCAD.DatabaseServices.Entity

''' <summary>
''' Utilities for Pipes.
''' </summary>

Public Module PipCmdUtils
	''' <summary>
	''' Needs at least two pipes. The plan geometry orders the pipes; each pipe that matches a step
	''' of that order adds vertices at the elevations of the chosen reference.
	''' </summary>
	Public Sub Connect()
		ActEdt.SetCommandHelp("")

		Dim colPipObjIds As List(Of ObjectId) = PipesSelect(ActEdt)
		If colPipObjIds.Count > 1 Then
			ActEdt.WriteMessage(vbLf & "DS> Total of [" & colPipObjIds.Count.ToString & "] pipes found.")

			Dim pkoPriOpt As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Elevations:")
			pkoPriOpt.Keywords.Add("Bottom")
			pkoPriOpt.Keywords.Add("Center")
			pkoPriOpt.Keywords.Add("Invert")
			pkoPriOpt.Keywords.Add("Obvert")
			pkoPriOpt.Keywords.Add("Top")
			' The default keyword is the last stored choice, or Invert when nothing has been
			' stored yet.
			pkoPriOpt.Keywords.Default = RegGetValue("C3DTools", "PipConFea", "PriOpt", "Invert")

			Dim prrPriOpt As PromptResult = ActEdt.GetKeywords(pkoPriOpt)
			If prrPriOpt.Status = PromptStatus.OK Then
				Dim colVerts As List(Of Vertex3d) = New List(Of Vertex3d)
				Dim oidFea As ObjectId = ObjectId.Null
				' Only the first letter of the keyword (B, C, I, O or T) goes to
				' ComPipes.Elevation as the reference code.
				Dim bytRef As String = prrPriOpt.StringResult.Substring(0, 1)
				RegPutValue("C3DTools", "PipConFea", "PriOpt", prrPriOpt.StringResult)

				Using tr As Transaction = ActDbs.TransactionManager.StartTransaction

					Dim colPnt3s As List(Of Point3d) = New List(Of Point3d)
					Dim colSegs As List(Of Segment) = New List(Of Segment)

					For i As Integer = 0 To colPipObjIds.Count - 1
						Dim pipCur As Pipe = colPipObjIds(i).GetObject(OpenMode.ForRead)
						' Each segment is projected to 2D and back with zero bulge, so chaining
						' compares plan positions only and ignores elevation and arcs.
						colSegs.Add(New Segment(pipCur.StartPoint.To2D.To3D, pipCur.EndPoint.To2D.To3D, 0))
						SupExtPoint3d.CheckAdd(colPnt3s, pipCur.StartPoint)
						SupExtPoint3d.CheckAdd(colPnt3s, pipCur.EndPoint)
					Next


					' Only the first chain is followed, so pipes that do not connect to it in plan
					' add no vertices.
					Dim colSegLst As List(Of List(Of Point3d)) = SegmentList.JoinVectors(colSegs)
					Dim colVPl3d As List(Of Point3d) = colSegLst(0)

					For i As Integer = 0 To colVPl3d.Count - 2
						Dim segCur As Segment = New Segment(colVPl3d(i), colVPl3d(i + 1))
						For j As Integer = 0 To colPipObjIds.Count - 1
							Dim pipCur As Pipe = colPipObjIds(j).GetObject(OpenMode.ForRead)
							Dim pntSTP As Point3d = pipCur.StartPoint
							' Both ends take the chosen reference, with "B" used for the start
							' point and "E" for the end point.
							pntSTP.SetElevAbsolute(ComPipes.Elevation(pipCur, "B", bytRef))
							Dim pntEDP As Point3d = pipCur.EndPoint
							pntEDP.SetElevAbsolute(ComPipes.Elevation(pipCur, "E", bytRef))
							Dim segCmp As Segment = New Segment(pntSTP, pntEDP, ComPipes.Bulge(pipCur))

							' A result of -1 means the pipe matches the chain step but runs the
							' other way, so it is reversed and treated as a match. Any result
							' other than +1 skips to the next pipe.
							Dim iRet As Integer = segCur.Compare2d(segCmp)
							If iRet = -1 Then
								segCmp = segCmp.Reversed
								iRet = +1
							End If
							If iRet = +1 Then
								' The first matched pipe seeds the list with its start point and
								' bulge.
								If colVerts.Count = 0 Then colVerts.Add(New Vertex3d(segCmp.BegPnt, segCmp.BulFac))

								' If this pipe starts at a different elevation than the last
								' vertex, an extra vertex is added at its start point nudged by
								' 0.0001. For example, with an end at 100.00 and the next start at
								' 99.90, the vertices are end 100.00, nudged start 99.90, then the
								' next end.
								If Not segCmp.BegPnt.Z.Equals(colVerts(colVerts.Count - 1).Point.Z) Then
									colVerts.Add(New Vertex3d(segCmp.BegPnt.Nudged(0.0001), 0))
								End If

								' The end vertex carries the pipe's bulge.
								colVerts.Add(New Vertex3d(segCmp.EndPnt, segCmp.BulFac))

								' Only the first matching pipe is used for each chain step.
								Exit For
							Else
								Continue For
							End If
						Next
					Next

					oidFea = FeatureAdd(colVerts, "", "", False)

					tr.Commit()
				End Using
			End If
		Else
			' Reached when fewer than two pipes are selected.
			ActEdt.EchoString("DS> Insufficient number of pipes selected !!!", True)
		End If

	End Sub

	''' <summary>
	''' Loops pick and edit until a pick returns anything but OK. The Finally block turns forced
	''' pick off, clears drawn graphics and detaches the hover handler, even when an exception
	''' occurs.
	''' </summary>
	Public Sub QuickEdit()
		ActEdt.SetCommandHelp("")

		AddHandler DocumentManager.MdiActiveDocument.Editor.PointMonitor, AddressOf PipeHoverCallBack
		Try
		ActEdt.TurnForcedPickOn()

		Dim bolBrk As Boolean = False
		While bolBrk = False
			Dim peoPip As PromptEntityOptions = New PromptEntityOptions(vbLf & "DS> Select Pipe At Desired Position:")
			peoPip.SetRejectMessage(vbLf & "DS> Selection Error !")
			' Only profile-view parts and pipes are accepted; the True flag also admits derived
			' classes.
			peoPip.AddAllowedClass(GetType(ProfileViewPart), True)
			peoPip.AddAllowedClass(GetType(Pipe), True)

			Dim perPip As PromptEntityResult = ActEdt.GetEntity(peoPip)
			If perPip.Status = PromptStatus.OK Then
				Dim oidSel As ObjectId = perPip.ObjectId
				Dim pntSel As Point3d = perPip.PickedPoint
				Dim dbsAct As Database = DocumentManager.MdiActiveDocument.Database

				Using tr As Transaction = dbsAct.TransactionManager.StartTransaction
					Dim entSel As Entity = oidSel.GetObject(OpenMode.ForRead)
					Dim stPTyp As String = SplitLast(entSel.GetType.Name, "")
					If (stPTyp = "Pipe") Or (stPTyp = "ProfileViewPart") Then
						Dim dlbPer As Double = 0
						Dim pipPrv As Pipe = Nothing
						If stPTyp = "Pipe" Then
							pipPrv = entSel
							Dim dlbDis As Double = Distance(pipPrv.StartPoint, pntSel, False)
							' Percent along the pipe is the distance from the start point over the
							' 2D center-to-center length. For example, a pick 30 from the start of
							' a 120-long pipe gives 25 percent, which selects the grade edit.
							dlbPer = (dlbDis / pipPrv.Length2DCenterToCenter) * 100
						Else
							Dim vewPip As ProfileViewPart = entSel
							Dim entRef As Entity = vewPip.ModelPartId.GetObject(OpenMode.ForRead)
							If SplitLast(entRef.GetType.Name, "") = "Pipe" Then
								pipPrv = entRef

								' In a profile view, percent is the horizontal position within the
								' part's extents. For example, extents from X 1000 to 1200 with a
								' pick at 1150 give 75 percent, so the grade edit holds End.
								Dim extPrv As Extents3d = CType(vewPip, Entity).GeometricExtents
								Dim dlbDis As Double = pntSel.X - extPrv.MinPoint.X
								Dim dbo As Double = extPrv.Width
								dlbPer = (dlbDis / dbo) * 100
							End If
						End If

						If pipPrv IsNot Nothing Then
							' The pipe is opened for read and must be upgraded before its points
							' or slope are set.
							pipPrv.UpgradeOpen()
							Dim bolDon As Boolean = False


							' The original center elevations are kept so structures of part type
							' 101 can be shifted by the same change.
							Dim stTElev As Double = pipPrv.StartPoint.Z
							Dim endElev As Double = pipPrv.EndPoint.Z
							' The prompt's default grade is Slope times 100, passed through
							' Inverted when the end is lower than the start.
							Dim pipGrd As Double = pipPrv.Slope * 100
							If pipPrv.EndPoint.Z < pipPrv.StartPoint.Z Then pipGrd = pipGrd.Inverted

							' The percent is rounded to one decimal before banding, so 14.96
							' becomes 15.0 and selects the grade edit. Values outside 0 to 100
							' match no case and change nothing.
							Select Case Math.Round(dlbPer, 1)
								Case 0 To 14.9
									Dim prdPro As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Begin Invert:")
									' Invert is the center elevation minus half the inner height.
									' For example, a center at 101.00 with inner height 1.00 gives
									' 100.50, and the entered value gets the half height added
									' back.
									prdPro.DefaultValue = pipPrv.StartPoint.Z - (pipPrv.InnerHeight * 0.5)
									Dim prdRes As PromptDoubleResult = ActEdt.GetDouble(prdPro)
									If prdRes.Status = PromptStatus.OK Then
										Dim dblZ As Double = prdRes.Value + (pipPrv.InnerHeight * 0.5)
										pipPrv.StartPoint = New Point3d(pipPrv.StartPoint.X, pipPrv.StartPoint.Y, dblZ)

										bolDon = True
									End If

								Case 15 To 85
									' Below 50 percent the start is held; exactly 50 holds the
									' end.
									Dim strHld As String = IIf(Math.Round(dlbPer, 1) < 50, "Start", "End")
									Dim prdPro As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Overall Grade (Hold " & strHld & "):")
									prdPro.DefaultValue = pipGrd
									Dim prdRes As PromptDoubleResult = ActEdt.GetDouble(prdPro)
									If prdRes.Status = PromptStatus.OK Then
										' The entered percent becomes a fraction, so 2 becomes
										' 0.02.
										Dim dblSlp As Double = GenDouble.DivideBy(prdRes.Value, 100)
										If Math.Round(dlbPer, 1) < 50 Then
											pipPrv.SetSlopeHoldStart(dblSlp)
											bolDon = True
										Else
											pipPrv.SetSlopeHoldEnd(dblSlp)

											bolDon = True
										End If
									End If

								Case 85.1 To 100
									Dim pdoPro As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Ending Invert:")
									pdoPro.DefaultValue = pipPrv.EndPoint.Z - (pipPrv.InnerHeight * 0.5)
									Dim prdRes As PromptDoubleResult = ActEdt.GetDouble(pdoPro)
									If prdRes.Status = PromptStatus.OK Then
										Dim dblZop As Double = prdRes.Value + (pipPrv.InnerHeight * 0.5)
										pipPrv.EndPoint = New Point3d(pipPrv.EndPoint.X, pipPrv.EndPoint.Y, dblZop)

										bolDon = True
									End If

							End Select

							' Structure checks run only when an edit was applied.
							If bolDon = True Then
								If pipPrv.StartStructureId.IsValid = True Then
									Dim strBeg As [Structure] = pipPrv.StartStructureId.GetObject(OpenMode.ForWrite)

									' A rim conflict only produces a warning; nothing is changed.
									If ComPipes.StartTop(pipPrv) > strBeg.RimElevation Then ActEdt.EchoString("DS> Warning: Pipe start higher than starting structure rim !!!", True)

									' For part types other than 101, the sump is set to the pipe
									' bottom minus floor thickness, with thickness left at zero
									' for type 103; a bottom of 95.0 with a 0.5 floor gives 94.5.
									' Type 101 is shifted by the change in start elevation, which
									' is zero when only the end moved.
									If ComPipes.StartBottom(pipPrv) < strBeg.SumpElevation Then
										If strBeg.PartType <> CType(101, PartType) Then
											Dim dblThk As Double = 0
											If strBeg.PartType <> CType(103, PartType) Then dblThk = strBeg.FloorThickness
											strBeg.SumpElevation = ComPipes.StartBottom(pipPrv) - dblThk
										Else
											strBeg.SumpElevation += (pipPrv.StartPoint.Z - stTElev)
										End If

										ActEdt.EchoString("DS> Pipe start lower than begin structure, sump lowered !!!", True)
									End If
								End If

								' Applies the same rim warning and sump rules at the end
								' structure, using the end elevation change.
								If pipPrv.EndStructureId.IsValid = True Then
									Dim strEnd As [Structure] = pipPrv.EndStructureId.GetObject(OpenMode.ForWrite)

									If ComPipes.EndTop(pipPrv) > strEnd.RimElevation Then ActEdt.EchoString("DS> Warning: Pipe end higher than ending structure rim !!!", True)

									If ComPipes.EndBottom(pipPrv) < strEnd.SumpElevation Then
										If strEnd.PartType <> CType(101, PartType) Then
											Dim dblThk As Double = 0
											If strEnd.PartType <> CType(103, PartType) Then dblThk = strEnd.FloorThickness
											strEnd.SumpElevation = ComPipes.EndBottom(pipPrv) - dblThk
										Else
											strEnd.SumpElevation += (pipPrv.EndPoint.Z - endElev)
										End If

										ActEdt.EchoString("DS> Pipe End lower than begin structure, sump lowered !!!", True)

									End If

								End If

							End If
						End If

					End If

					' Each pick commits its own transaction before the next prompt.
					tr.Commit()

				End Using

			Else
				bolBrk = True
			End If

		End While

		Finally
		ActEdt.TurnForcedPickOff()

		ActEdt.DrawClear()

		RemoveHandler DocumentManager.MdiActiveDocument.Editor.PointMonitor, AddressOf PipeHoverCallBack
		End Try

	End Sub

	''' <summary>
	''' All resizes or regrades share one transaction, and the chosen options and values are stored
	''' as defaults for the next run.
	''' </summary>
	Public Sub SegmentProps()
		ActEdt.SetCommandHelp("")

		Dim colPipObjIds As List(Of ObjectId) = PipesSelect(ActEdt)
		If colPipObjIds.Count > 0 Then
			ActEdt.WriteMessage(vbLf & "DS> Total of [" & colPipObjIds.Count.ToString & "] pipes found.")

			Dim pkoPriOpt As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Option:")
			pkoPriOpt.Keywords.Add("Diameter")
			pkoPriOpt.Keywords.Add("Slope")
			pkoPriOpt.Keywords.Default = RegGetValue("C3DTools", "PipSegPrp", "PriOpt", "Diameter")

			Dim prrPriOpt As PromptResult = ActEdt.GetKeywords(pkoPriOpt)
			If prrPriOpt.Status = PromptStatus.OK Then
				RegPutValue("C3DTools", "PipSegPrp", "PriOpt", prrPriOpt.StringResult)

				Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
					Select Case prrPriOpt.StringResult.ToUpper
						Case "DIAMETER"
							Dim prdDia As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> New Diameter:")
							prdDia.DefaultValue = RegGetValue("C3DTools", "PipSegPrp", "NewDia", 12.0)
							Dim prdRes As PromptDoubleResult = ActEdt.GetDouble(prdDia)
							If prdRes.Status = PromptStatus.OK Then
								For Each oidPip In colPipObjIds
									Dim pipCur As Pipe = oidPip.GetObject(OpenMode.ForWrite)
									' Only pipes whose outer size exceeds their inner size are
									' resized.
									If pipCur.OuterDiameterOrWidth > pipCur.InnerDiameterOrWidth Then
										Try
											' When the parts list rejects the size, a message is
											' shown and the loop stops, but pipes already resized
											' stay changed because the transaction is still
											' committed.
											pipCur.ResizeByInnerDiameterOrWidth(prdRes.Value, False)
										Catch ex As InvalidOperationException
											MsgBox("An invalid operation error occurred, perhaps the" & Chr(13) & Chr(10) & _
												   "size specified is not available in the parts list?", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "C3D Tools")
											Exit For
										End Try
									End If
									RegPutValue("C3DTools", "PipSegPrp", "NewDia", prdRes.Value)
								Next
							End If


						Case "SLOPE"
							Dim prdSlp As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> New Slope:")
							prdSlp.DefaultValue = RegGetValue("C3DTools", "PipSegPrp", "NewSlp", 1.0)
							Dim prdRes As PromptDoubleResult = ActEdt.GetDouble(prdSlp)
							If prdRes.Status = PromptStatus.OK Then

								Dim pkoPos As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Option:")
								pkoPos.Keywords.Add("Begin")
								pkoPos.Keywords.Add("End")
								pkoPos.Keywords.Default = RegGetValue("C3DTools", "PipSegPrp", "SlpFix", "Begin")

								Dim prrPos As PromptResult = ActEdt.GetKeywords(pkoPos)
								If prrPos.Status = PromptStatus.OK Then
									RegPutValue("C3DTools", "PipSegPrp", "NewSlp", prdRes.Value)
									RegPutValue("C3DTools", "PipSegPrp", "SlpFix", prrPos.StringResult)

									' The entered percent becomes a fraction, so 1.0 becomes 0.01.
									Dim dblSlp As Double = GenDouble.DivideBy(prdRes.Value, 100)
									For Each oidPip In colPipObjIds
										Dim pipCur As Pipe = oidPip.GetObject(OpenMode.ForWrite)
										' Begin holds the start elevation and End holds the end
										' elevation.
										If prrPos.StringResult.StartsWith("B") Then
											pipCur.SetSlopeHoldStart(dblSlp)
										Else
											pipCur.SetSlopeHoldEnd(dblSlp)
										End If
									Next
								End If
							End If

					End Select

					tr.Commit()

				End Using

			End If

		End If
	End Sub

	''' <summary>
	''' Runs on every cursor move while QuickEdit is attached. It takes the first picked pipe,
	''' profile-view part or structure and draws a marker plus a tooltip for it. bolSav records
	''' whether anything was shown; if nothing was, drawn graphics and the tooltip are cleared.
	''' </summary>
	Private Sub PipeHoverCallBack(sender As Object, e As PointMonitorEventArgs)
		Dim bolSav As Boolean = False
		Try
			Dim fspPat As FullSubentityPath() = e.Context.GetPickedEntities

			If fspPat.Length > 0 Then
				' The transaction is read-only and is disposed without a commit.
				Using tr As Transaction = ActEdt.Document.TransactionManager.StartTransaction

					Dim oidSel As ObjectId = ObjectId.Null

					For i As Integer = 0 To fspPat.Length - 1
						Dim spnCur As FullSubentityPath = fspPat(i)
						' Only the first object id of each subentity path is checked.
						Dim oidCur As ObjectId = spnCur.GetObjectIds()(0)
						Dim entCur As Entity = oidCur.GetObject(OpenMode.ForRead)
						Dim stPTyp As String = SplitLast(entCur.GetType.Name, "")
						If (stPTyp = "Pipe") Or (stPTyp = "ProfileViewPart") Or (stPTyp = "Structure") Then
							oidSel = oidCur
							Exit For
						End If
					Next

					If oidSel.IsValid Then
						Dim enPFin As Entity = oidSel.GetObject(OpenMode.ForRead)
						Dim stPTyp As String = SplitLast(enPFin.GetType.Name, "")
						Dim dbPPer As Double = 0
						If (stPTyp = "Pipe") Or (stPTyp = "ProfileViewPart") Then
							Dim pipPrv As Pipe = Nothing
							If stPTyp = "Pipe" Then
								pipPrv = enPFin
								Dim dlbDis As Double = Distance(pipPrv.StartPoint, e.Context.RawPoint, False)
								dbPPer = (dlbDis / pipPrv.Length2DCenterToCenter) * 100
								ActEdt.DrawClear()

								' Uses the same bands as QuickEdit, so the marker matches the edit
								' a click would offer.
								Select Case Math.Round(dbPPer, 1)
									Case 0 To 14.9
										ActEdt.DrawTriangle(pipPrv.StartPoint, 10)

									Case 15 To 85
										Dim doGrd As Double = pipPrv.Slope * 100
										' The arrow's azimuth runs from the end point to the start
										' point and gets 180 added when the end is lower. A zero
										' grade shows a dot instead of an arrow.
										Dim doAzi As Double = Azimuth(pipPrv.EndPoint, pipPrv.StartPoint)
										Dim pnHal As Point3d = pipPrv.StartPoint.HalfWayTo(pipPrv.EndPoint)
										If pipPrv.EndPoint.Z < pipPrv.StartPoint.Z Then
											doGrd = doGrd.Inverted
											doAzi += 180
										End If
										If doGrd = 0 Then
											ActEdt.DrawDot(pnHal, 12)
										Else
											ActEdt.DrawArrow(pnHal, doAzi, 10)
										End If

									Case 85.1 To 100
										ActEdt.DrawTriangle(pipPrv.EndPoint, 10)

								End Select

							Else
								Dim vewPfv As ProfileViewPart = enPFin
								Dim entPip As Entity = vewPfv.ModelPartId.GetObject(OpenMode.ForRead)
								If SplitLast(entPip.GetType.Name, "") = "Pipe" Then
									pipPrv = entPip

									Dim extPfv As Extents3d = CType(vewPfv, Entity).GeometricExtents
									Dim dlbDis As Double = e.Context.RawPoint.X - extPfv.MinPoint.X
									Dim dblLen As Double = extPfv.Width
									dbPPer = (dlbDis / dblLen) * 100
									ActEdt.DrawClear()

									' dbProV is the elevation change. dbProH scales half the outer
									' height into view units to give dbRad, which insets the
									' markers from the extents.
									Dim dbProV As Double = pipPrv.EndPoint.Z - pipPrv.StartPoint.Z
									Dim dbProH As Double = extPfv.Height / dbProV

									Dim dbRad As Double = Math.Abs(pipPrv.OuterHeight * 0.5 * dbProH)

									' When the pipe falls, the start marker sits at the left edge
									' near the top and the end marker at the right edge near the
									' bottom. When it rises, the positions are swapped; when it is
									' flat, both sit at the vertical center.
									Dim ptSTP As Point3d = New Point3d(extPfv.MinPoint.X, extPfv.Center.Y, 0)
									If dbProV < 0 Then
										ptSTP = New Point3d(extPfv.MinPoint.X, extPfv.MaxPoint.Y - dbRad, 0)
									ElseIf dbProV > 0 Then
										ptSTP = New Point3d(extPfv.MinPoint.X, extPfv.MinPoint.Y + dbRad, 0)
									End If

									Dim ptEDP As Point3d = New Point3d(extPfv.MaxPoint.X, extPfv.Center.Y, 0)
									If dbProV < 0 Then
										ptEDP = New Point3d(extPfv.MaxPoint.X, extPfv.MinPoint.Y + dbRad, 0)
									ElseIf dbProV > 0 Then
										ptEDP = New Point3d(extPfv.MaxPoint.X, extPfv.MaxPoint.Y - dbRad, 0)
									End If

									Select Case Math.Round(dbPPer, 1)
										Case 0 To 14.9
											ActEdt.DrawTriangle(ptSTP, 10)

										Case 15 To 85
											Dim doGrd As Double = pipPrv.Slope * 100
											Dim doAzi As Double = Azimuth(ptEDP, ptSTP)
											Dim pnHal As Point3d = ptSTP.HalfWayTo(ptEDP)
											If dbProV = 0 Then ActEdt.DrawDot(pnHal, 12)
											If dbProV < 0 Then
												doAzi += 180
												ActEdt.DrawArrow(pnHal, doAzi, 10)
											ElseIf dbProV > 0 Then
												ActEdt.DrawArrow(pnHal, doAzi, 10)
											End If

										Case 85.1 To 100
											ActEdt.DrawTriangle(ptEDP, 10)

									End Select

								End If
							End If

							If pipPrv IsNot Nothing Then
								Dim strTit As String = ""
								Select Case Math.Round(dbPPer, 1)
									Case 0 To 14.9
										strTit = "Invert: " & Format((pipPrv.StartPoint.Z - (pipPrv.InnerHeight * 0.5)), "0.00")

									Case 15 To 85
										' Slope is shown as a percent, so 0.015 displays as
										' "1.50%".
										strTit = "Grade: " & pipPrv.Slope.ToString("0.00%")

									Case 85.1 To 100
										strTit = "Invert: " & Format(pipPrv.EndPoint.Z - (pipPrv.InnerHeight * 0.5), "0.00")

								End Select
								e.AppendToolTipText(strTit)

								bolSav = True
							End If

						ElseIf stPTyp = "Structure" Then
							Dim strTOT As String = ""

							Dim strRef As [Structure] = oidSel.GetObject(OpenMode.ForRead)
							strTOT = strTOT & "Name: " & strRef.Name & Chr(13)
							strTOT = strTOT & "Rim: " & strRef.RimElevation.ToString("0.00") & Chr(13)
							strTOT = strTOT & "Sump: " & strRef.SumpElevation.ToString("0.00") & Chr(13)
							strTOT = strTOT & "Height: " & strRef.RimToSumpHeight.ToString("0.00")

							e.AppendToolTipText(strTOT)
							bolSav = True
						End If
					End If

				End Using
			End If

		Catch exc As Exception
			' Errors are echoed with their stack trace instead of being raised out of the event
			' handler.
			ActEdt.EchoString(exc.Message & exc.StackTrace, True)
		End Try

		' Clears any marker and tooltip from an earlier cursor position when nothing qualified
		' this time.
		If bolSav = False Then
			ActEdt.DrawClear()
			e.AppendToolTipText("")
		End If
	End Sub

End Module
