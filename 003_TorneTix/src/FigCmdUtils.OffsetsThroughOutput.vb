' Three figure commands share one pattern: they filter the user's pick to arcs, lines, polylines,
' splines and Civil 3D feature lines or survey figures, then work on them inside transactions.
' Offsets asks for horizontal and vertical distances and a flow direction, seeding each prompt
' from the C3DTools/FigDrwOfs registry key and writing the answers back. It then creates offsets
' and, in a second transaction, registers or renames the new objects. Origin moves the start of
' one closed figure to a picked point with endpoint snapping on, and Output lists each figure's
' vertices with station, coordinates and arc radii in a grid.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices

Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenStrings

Imports Acad = Autodesk.AutoCAD.Internal.Utils
Partial Friend Module FigCmdUtils

		''' <summary>
		''' Offset Figure Selection
		''' </summary>
		Public Sub Offsets()

				SetCommandHelp(ActEdt(), "")

				ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")

				Dim types As New List(Of TypedValue)
				' Matches entity DXF names, so only these curve and Civil 3D figure types can be
				' picked; Origin and Output repeat the same list.
				types.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
				Dim sf As New SelectionFilter(types.ToArray)
				Dim pp As PromptSelectionResult = ActEdt.GetSelection(sf)
				If (pp.Status <> PromptStatus.OK) Then Exit Sub

				Dim dox As New PromptDoubleOptions(vbCrLf & "DS> Horizontal Distance:")
				' Defaults come from the registry so the last values entered are offered again; 10
				' and 0 apply on first use.
				dox.DefaultValue = RegGetValue("C3DTools", "FigDrwOfs", "HorDis", 10.0)
				Dim dx As PromptDoubleResult = ActEdt.GetDouble(dox)
				If (dx.Status <> PromptStatus.OK) Then Exit Sub

				Dim doy As New PromptDoubleOptions(vbCrLf & "DS> Vertical Distance:")
				doy.DefaultValue = RegGetValue("C3DTools", "FigDrwOfs", "VerDis", 0.0)
				Dim dy As PromptDoubleResult = ActEdt.GetDouble(doy)
				If (dy.Status <> PromptStatus.OK) Then Exit Sub

				Dim kdx As New PromptKeywordOptions(vbCrLf & "DS> Flow Direction:")
				kdx.Keywords.Add("Both")
				kdx.Keywords.Add("Normal")
				kdx.Keywords.Add("Reversed")
				kdx.Keywords.Default = RegGetValue("C3DTools", "FigDrwOfs", "FloDir", "Normal")
				Dim st As PromptResult = ActEdt.GetKeywords(kdx)
				' None is accepted as well as OK, so an empty reply still goes ahead with whatever
				' StringResult holds.
				If (st.Status <> PromptStatus.OK And st.Status <> PromptStatus.None) Then Exit Sub

				Dim aids As New List(Of ObjectId)
				' Values are saved only after all three prompts succeed, so a cancelled run leaves
				' the stored defaults untouched.
				RegPutValue("C3DTools", "FigDrwOfs", "FloDir", st.StringResult)
				RegPutValue("C3DTools", "FigDrwOfs", "HorDis", dx.Value)
				RegPutValue("C3DTools", "FigDrwOfs", "VerDis", dy.Value)

				Using trx As Transaction = ActDbs.TransactionManager.StartTransaction
						For Each aid As ObjectId In pp.Value.GetObjectIds
								Dim crv As Curve = TryCast(aid.GetObject(OpenMode.ForRead), Curve)
								' Selected ids that are not Curves are skipped without a message.
								If (crv Is Nothing) Then Continue For
								' Both makes two sets of offsets from the same curve, one with N
								' and one with R; any other answer is passed through as typed.
								If (st.StringResult = "Both") Then
										aids.AddRange(SupExtCurve.Offsets(crv, "N", dx.Value, dy.Value))
										aids.AddRange(SupExtCurve.Offsets(crv, "R", dx.Value, dy.Value))
								Else
										aids.AddRange(SupExtCurve.Offsets(crv, st.StringResult, dx.Value, dy.Value))
								End If
						Next

						trx.Commit()
				End Using

				' Runs after the offsets are committed, reopening every new id for write.
				Using trx As Transaction = ActDbs.TransactionManager.StartTransaction
						For Each aid As ObjectId In aids
								Dim enty As Entity = aid.GetObject(OpenMode.ForWrite)
								' Objects whose type name does not end in FeatureLine are turned
								' into features with the Common and Standard arguments, while
								' feature lines instead get a fresh upper-case GUID as their name.
								If (Not SplitLast(enty.GetType.ToString, "").Equals("FeatureLine")) Then
										CivFeature.FeatureAdd(aid, "Common", "Standard", Nothing)
								Else
										Dim ffl As Autodesk.Civil.DatabaseServices.FeatureLine = enty
										ffl.Name = Guid.NewGuid.ToString.ToUpper
								End If
						Next

						trx.Commit()
				End Using

		End Sub

		''' <summary>
		''' Set Figure Origin
		''' </summary>
		Public Sub Origin()

				SetCommandHelp(ActEdt(), "")

				Dim per As New PromptEntityOptions(vbLf & "DS> Select Figure: ")
				Dim types As New List(Of TypedValue)
				types.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
				Dim entr As PromptEntityResult = ActEdt.GetEntity(per)

				If (entr.Status <> PromptStatus.OK) Then Exit Sub

				Dim adb As Database = Application.DocumentManager.MdiActiveDocument.Database
				Using trx As Transaction = adb.TransactionManager.StartTransaction()

						Dim enty As Entity = entr.ObjectId.GetObject(OpenMode.ForWrite)
						' Only closed figures can take a new origin; an open one gets a message,
						' and the transaction still commits with no change.
						If (SupExtEntity.IsClosed(enty) = False) Then
								EchoString(ActEdt(), "DS> Selected Figure is Not Closed !!!", True)
						Else
								' OSMODE 1 is endpoint snap only; the previous value is kept and
								' restored after the pick, whether or not a point was given.
								Dim sm As Short = CShort(Application.GetSystemVariable("OSMODE"))
								EchoString(ActEdt(), "DS> Osnap set to EndPoint ...", True)
								Application.SetSystemVariable("OSMODE", 1)

								Dim ppo As New PromptPointOptions(vbCrLf & "DS> Pick New Origin Point:")
								Dim ppr As PromptPointResult = ActEdt.GetPoint(ppo)

								If (ppr.Status = PromptStatus.OK) Then FigOrigin(entr.ObjectId, ppr.Value)
								Application.SetSystemVariable("OSMODE", sm)
						End If

						trx.Commit()
				End Using

		End Sub

		''' <summary>
		''' Export Figure data
		''' </summary>
		Public Sub Output()

				SetCommandHelp(ActEdt(), "")

				ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")

				Dim types As New List(Of TypedValue)
				types.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
				Dim sf As New SelectionFilter(types.ToArray)
				Dim pr As PromptSelectionResult = ActEdt.GetSelection(sf)
				If (pr.Status <> PromptStatus.OK) Then Exit Sub

				Using trx As Transaction = ActDbs.TransactionManager.StartTransaction
						Using dgv As New System.Windows.Forms.DataGridView
								dgv.AllowUserToAddRows = False
								dgv.RowHeadersVisible = False

								dgv.Columns.Add("COL000", "Name")
								dgv.Columns.Add("COL001", "Station")
								dgv.Columns.Add("COL002", "Northing")
								dgv.Columns.Add("COL003", "Easting")
								dgv.Columns.Add("COL004", "Elevation")
								dgv.Columns.Add("COL005", "Radius")


								For Each idx As ObjectId In pr.Value.GetObjectIds
										Dim ent As Entity = trx.GetObject(idx, OpenMode.ForRead)

										Dim pts As List(Of Vertex3d) = GenFigures.GetData(ent)
										Dim nm As String = GetNameDesc(ent).Item1

										Dim crv As Curve = TryCast(ent, Curve)
										' Non-curves are skipped after their name and data were
										' read, so they add no rows.
										If (crv Is Nothing) Then Continue For
										' A name row heads each figure, and its vertex rows follow
										' with the name column empty.
										dgv.Rows.Add(New Object() {nm, "", "", "", "", ""})

										Dim bgx As Double = 0
										Dim ptx As New Point3d

										For i As Integer = 0 To pts.Count - 1
												Dim vrx As Vertex3d = pts.Item(i)
												' Station is the distance along the curve from its
												' start to this vertex.
												Dim sxt As Double = crv.GetDistAtPoint(vrx.Point)

												' A nonzero bulge on the previous vertex means the
												' segment ending here is an arc, so a radius row
												' goes between the two vertex rows.
												If (i > 0 AndAlso bgx <> 0) Then
														Dim cip As Double = Distance(ptx, vrx.Point, False)
														' Bulge is the tangent of a quarter of the included
														' angle, so twice its arctangent is half that angle,
														' and the radius is half the chord over its sine;
														' for bulge 1 and chord 10, Atan(1)*2 = pi/2, Sin =
														' 1, radius 5.
														Dim rad As Double = Math.Abs((cip / 2) / Math.Sin(Math.Atan(Math.Abs(bgx)) * 2))
														dgv.Rows.Add(New Object() {"", "", "", "", "", rad})
												End If

												' Northing takes Y and Easting takes X, matching the
												' column headers.
												dgv.Rows.Add(New Object() {"", sxt, vrx.Point.Y, vrx.Point.X, vrx.Point.Z, ""})
												ptx = vrx.Point
												bgx = vrx.Bulge
										Next

								Next
								' The filled grid is handed on while the transaction is still
								' open; the grid is disposed when its Using block ends.
								PromptOutput(dgv)
						End Using
						trx.Commit()
				End Using

		End Sub

End Module
