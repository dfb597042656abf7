' Provides two Civil 3D surface commands that each run from the active editor and commit their
' work in one transaction. DrawMesh samples a TIN or grid surface on a square grid inside a picked
' rectangle. It builds a quad-faced subdivision mesh in model space from those samples and can
' label each cell with its mean corner elevation. EdgeProcess collects the TIN triangle edges
' longer than a given length, deletes them and rebuilds the surface. Both store their last answers
' in the registry under C3DTools, so the next run offers them as defaults.
Imports DotNetSupp
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports CivilTin = Autodesk.Civil.DatabaseServices.TinSurface

Partial Public Module SurCmdUtils

	Public Sub DrawMesh()
		SetCommandHelp(ActEdt, "")
		Dim pe As New PromptEntityOptions(vbLf & "DS> Select Surface: ")
		pe.SetRejectMessage(vbLf & "DS> Selection Error !")
		pe.AddAllowedClass(GetType(CivilTin), True)
		pe.AddAllowedClass(GetType(GridSurface), True)
		Dim res As PromptEntityResult = ActEdt.GetEntity(pe)
		If res.Status <> PromptStatus.OK Then Exit Sub
		Dim BoundaryId As ObjectId = res.ObjectId
		Dim BoundaryDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
		Dim Temporary As Boolean = IIf(Application.GetSystemVariable("DELOBJ") = 0, False, True)
		Using BoundaryTrans As Transaction = BoundaryDwg.TransactionManager.StartTransaction
			Dim BoundaryBlockTable As BlockTable = BoundaryDwg.BlockTableId.GetObject(OpenMode.ForWrite)
			Dim BoundaryBlockTableRecord As BlockTableRecord = BoundaryTrans.GetObject(BoundaryBlockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
			Dim Surface As Autodesk.Civil.DatabaseServices.Surface = BoundaryTrans.GetObject(BoundaryId, OpenMode.ForRead)
			Dim pd As New PromptDistanceOptions(vbCrLf & "DS> Grid Interval")
			pd.AllowZero = False
			pd.AllowNegative = False
			pd.AllowNone = True
			' The last interval used is the default, and 50 is offered on the first run.
			pd.DefaultValue = GenRegistry.RegGetValue("C3DTools", "SurDrwMes", "CelSiz", 50.0R)
			Dim CellSize As PromptDoubleResult = ActEdt.GetDistance(pd)
			If CellSize.Status = PromptStatus.OK Then
				GenRegistry.RegPutValue("C3DTools", "SurDrwMes", "CelSiz", CellSize.Value)
				' The snap settings are saved here so that the ExitCommand block can restore them,
				' including when a corner prompt is cancelled.
				Dim StoredSnapMode As Short = Application.GetSystemVariable("SNAPMODE")
				Dim StoredSnapUnit As Autodesk.AutoCAD.Geometry.Point2d = Application.GetSystemVariable("SNAPUNIT")
				Application.SetSystemVariable("SNAPMODE", CShort(1))
				' The snap spacing is set to the cell size, so the picked corners land on whole
				' multiples of the interval.
				Application.SetSystemVariable("SNAPUNIT", New Point2d(CellSize.Value, CellSize.Value))
				If StoredSnapMode = 0 Then EchoString(ActEdt, "DS> SnapMode Temporarily Turned On ...", True)
				Dim ppo1 As New PromptPointOptions(vbCrLf & "DS> First Corner:")
				Dim ppr1 As PromptPointResult = ActEdt.GetPoint(ppo1)
				' GoTo is used instead of Exit Sub so that the snap settings are still restored;
				' the transaction then commits with nothing added.
				If ppr1.Status <> PromptStatus.OK Then GoTo ExitCommand
				Dim pco1 As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", ppr1.Value)
				Dim ppr2 As PromptPointResult = ActEdt.GetCorner(pco1)
				If ppr2.Status <> PromptStatus.OK Then GoTo ExitCommand
				' The extents sort the two picks, so mn is the lower-left corner and mx the
				' upper-right whatever order the corners were picked in.
				Dim Ext As Global.Autodesk.AutoCAD.DatabaseServices.Extents3d = New Global.Autodesk.AutoCAD.DatabaseServices.Extents3d
				Ext.AddPoint(ppr1.Value)
				Ext.AddPoint(ppr2.Value)
				Dim mn As Global.Autodesk.AutoCAD.Geometry.Point3d = Ext.MinPoint
				Dim mx As Global.Autodesk.AutoCAD.Geometry.Point3d = Ext.MaxPoint
				Dim pk1 As New PromptKeywordOptions(vbCrLf & "DS> Label Option ")
				pk1.Keywords.Add("Average")
				pk1.Keywords.Add("None")
				pk1.Keywords.Default = "None"
				pk1.AllowNone = True
				Dim res1 As PromptResult = ActEdt.GetKeywords(pk1)
				Dim Indices As Int32Collection = New Int32Collection
				Dim Vertices As Point3dCollection = New Point3dCollection
				' Assigning the Double to an Integer rounds it. With a height of 120 and a cell of
				' 50, 2.4 + 1 gives 3 rows, but 2.6 + 1 gives 4, so the grid can pass the picked
				' corner.
				Dim YC As Integer = (mx.Y - mn.Y) / CellSize.Value + 1
				Dim XC As Integer = (mx.X - mn.X) / CellSize.Value + 1
				Dim ElevationR(YC + 0, XC + 0) As Double
				Dim starty As Double = mn.Y
				ProgressInit(ActEdt, "Evaluating:", YC)
				For L1 As Integer = 0 To YC - 1
					Dim startx As Double = mn.X
					For L2 As Integer = 0 To XC - 1
						Dim ElevVal As Double = 0
						Try
							' If the lookup throws, ElevVal stays 0. The mesh vertex then sits at
							' z 0, while ElevationR records NaN so the labelling pass can leave
							' that point out.
							ElevVal = Surface.FindElevationAtXY(startx, starty)
							ElevationR(L1, L2) = ElevVal
						Catch ex As System.Exception
							ElevationR(L1, L2) = Double.NaN
						End Try
						' Vertices fill row by row along X, one row per Y step, so the point at
						' (L1, L2) has index L2 + L1 * XC.
						Vertices.Add(New Point3d(startx, starty, ElevVal))
						startx += CellSize.Value
					Next
					starty += CellSize.Value
					ProgressBump(ActEdt)
				Next
				ProgressStop(ActEdt)
				For L1 As Integer = 0 To YC - 2
					For L2 As Integer = 0 To XC - 2
						' Each face record is a count followed by that many vertex indices. With
						' XC = 3, cell (0,0) becomes 4, 0, 3, 4, 1.
						Indices.Add(4)							' Quad
						Indices.Add(L2 + 0 + (L1 + 0) * XC)
						Indices.Add(L2 + 0 + (L1 + 1) * XC)
						Indices.Add(L2 + 1 + (L1 + 1) * XC)
						Indices.Add(L2 + 1 + (L1 + 0) * XC)
					Next
				Next
				Using smDraw As SubDMesh = New SubDMesh()		' Create a sudbdivision mesh
					smDraw.SetDatabaseDefaults()
					' A smoothing level of 0 keeps the faces flat between the sampled points.
					smDraw.SetSubDMesh(Vertices, Indices, 0)	' No Smoothing
					BoundaryBlockTableRecord.AppendEntity(smDraw)
					BoundaryTrans.AddNewlyCreatedDBObject(smDraw, True)
				End Using
				If res1.Status = PromptStatus.OK Then
					Select Case res1.StringResult.ToUpper
						Case "AVERAGE"
							Dim LUI As Integer = Application.GetSystemVariable("LUPREC")
							' The label precision follows LUPREC. LUPREC 2 gives "f2", so 123.456
							' shows as 123.46.
							Dim formatstr As String = "f" & LUI.ToString
							For L1 As Integer = 0 To YC - 2
								For L2 As Integer = 0 To XC - 2
									Dim S As Integer = 0
									Dim P As Double = 0
									Dim D1 As Double = ElevationR(L1 + 0, L2 + 0)
									Dim D2 As Double = ElevationR(L1 + 1, L2 + 0)
									Dim D3 As Double = ElevationR(L1 + 1, L2 + 1)
									Dim D4 As Double = ElevationR(L1 + 0, L2 + 1)
									' Only sampled elevations count, so points off the surface
									' drop out of the average, and a cell with no sampled corner
									' gets no label.
									If Not Double.IsNaN(D1) Then P += D1 : S += 1
									If Not Double.IsNaN(D2) Then P += D2 : S += 1
									If Not Double.IsNaN(D3) Then P += D3 : S += 1
									If Not Double.IsNaN(D4) Then P += D4 : S += 1
									If S > 0 Then
										' With corners 10, NaN, 12 and 14, P is 36 and S is 3, so
										' the label reads 12.
										Dim AV As Double = P / S.ToDouble
										' The label sits at the cell centre. With mn.X 1000, a
										' cell of 50 and L2 = 2, px is 1000 + 100 + 25 = 1125.
										Dim px As Double = mn.X + L2 * CellSize.Value + CellSize.Value * 0.5
										Dim py As Double = mn.Y + L1 * CellSize.Value + CellSize.Value * 0.5
										Using smText As MText = New MText()
											smText.SetDatabaseDefaults()
											smText.Attachment = AttachmentPoint.MiddleCenter
											' The text is raised to the average elevation, so it
											' floats at the height of the cell it describes.
											smText.Location = New Point3d(px, py, AV)
											smText.Contents = AV.ToString(formatstr)
											BoundaryBlockTableRecord.AppendEntity(smText)
											BoundaryTrans.AddNewlyCreatedDBObject(smText, True)
										End Using
									End If
								Next
							Next
					End Select
				End If
ExitCommand:
				Application.SetSystemVariable("SNAPUNIT", StoredSnapUnit)	' Retsore Snapmode
				Application.SetSystemVariable("SNAPMODE", StoredSnapMode)
			End If
			' The commit also runs when the interval prompt was cancelled. In that case the snap
			' settings were never changed.
			BoundaryTrans.Commit()
		End Using
	End Sub

	''' <summary>
	''' Delete is the only keyword offered. Whatever was last chosen is written back to the registry
	''' and becomes the next default.
	''' </summary>
	Public Sub EdgeProcess()
		SetCommandHelp(ActEdt, "")
		Dim pe As New PromptEntityOptions(vbLf & "DS> Select Surface: ")
		pe.SetRejectMessage(vbLf & "DS> Selection Error !")
		pe.AddAllowedClass(GetType(CivilTin), True)
		Dim res As PromptEntityResult = ActEdt.GetEntity(pe)
		If res.Status <> PromptStatus.OK Then Exit Sub
		Dim pk1 As New PromptKeywordOptions(vbLf & "DS> Option:")
		pk1.Keywords.Add("Delete")
		pk1.Keywords.Default = GenRegistry.RegGetValue("C3DTools", "SurEdgPrc", "KeyOpt", "Delete")
		Dim res1 As PromptResult = ActEdt.GetKeywords(pk1)
		If res1.Status <> PromptStatus.OK Then Exit Sub
		GenRegistry.RegPutValue("C3DTools", "SurEdgPrc", "KeyOpt", res1.StringResult)
		Select Case res1.StringResult
			Case "Delete"
				Dim pd As New PromptDistanceOptions(vbCrLf + "DS> Maximum Length:")
				' With the default of 0, every edge of positive length passes the test and is
				' queued for deletion.
				pd.DefaultValue = GenRegistry.RegGetValue("C3DTools", "SurEdgPrc", "MaxLen", 0.0R)
				Dim res2 As PromptDoubleResult = ActEdt.GetDistance(pd)
				If res2.Status <> PromptStatus.OK Then Exit Sub
				' The local Now holds the start time for the elapsed-time message; the later call
				' names Microsoft.VisualBasic.Now in full to read the current time.
				Dim Now As Date = Microsoft.VisualBasic.Now
				Dim RList As List(Of TinSurfaceEdge) = New List(Of TinSurfaceEdge)
				GenRegistry.RegPutValue("C3DTools", "SurEdgPrc", "MaxLen", res2.Value)
				Using Trans As Global.Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction()
					Dim Surface As CivilTin = res.ObjectId.GetObject(OpenMode.ForWrite)
					ProgressInit(ActEdt, "Evaluating:", Surface.Triangles.Count)
					For Each Tri As TinSurfaceTriangle In Surface.Triangles
						' Only edges strictly longer than the entered length qualify. The three
						' edges of each triangle are tested the same way.
						If Tri.Edge1.Vertex1.Location.DistanceTo(Tri.Edge1.Vertex2.Location) > res2.Value Then
							' The Contains check skips an edge already in the list by the list's
							' equality test, so an edge shared by two triangles is only listed
							' once if its edge objects compare equal.
							If RList.Contains(Tri.Edge1) = False Then RList.Add(Tri.Edge1)
						End If
						If Tri.Edge2.Vertex1.Location.DistanceTo(Tri.Edge2.Vertex2.Location) > res2.Value Then
							If RList.Contains(Tri.Edge2) = False Then RList.Add(Tri.Edge2)
						End If
						If Tri.Edge3.Vertex1.Location.DistanceTo(Tri.Edge3.Vertex2.Location) > res2.Value Then
							If RList.Contains(Tri.Edge3) = False Then RList.Add(Tri.Edge3)
						End If
						ProgressBump(ActEdt)
					Next
					ProgressStop(ActEdt)
					EchoString(ActEdt, "DS> Deleting (" & RList.Count & ") Edges ... ", False)
					' DoEvents lets the pending echo text show before the slow delete and rebuild
					' run.
					DoEvents()
					' The edges are removed as one batch, and the surface is then rebuilt so its
					' triangles reflect the change.
					Surface.DeleteLines(RList)
					Surface.Rebuild()
					' The snapshot, when one exists, is rebuilt as well so that it matches the
					' edited surface.
					If Surface.HasSnapshot Then Surface.RebuildSnapshot()
					EchoString(ActEdt, "DS> Deleting (" & RList.Count & ") Edges, Done.", True)
					DoEvents()
					EchoString(ActEdt, "DS> Committing Transaction ... ", False)
					DoEvents()
					Trans.Commit()
					' The elapsed time is printed with three decimals, so 1.23456 seconds shows as
					' "1.235 Seconds".
					EchoString(ActEdt, "DS> Committing Transaction ... " & Microsoft.VisualBasic.Now.Subtract(Now).TotalSeconds.ToString("0.000 Seconds"), True)
					DoEvents()
				End Using
		End Select
	End Sub

End Module
