' Reads a per-type list of key points from a drawing object and writes an edited list of the same
' shape back, choosing the handling by the object's runtime class name. GetPoints fixes the order
' and count of points for each type, and SetPoints reads the list by the same indexes. A caller
' can take the points, transform them, and pass them back together with AvgScl, which scales sizes
' that cannot be rebuilt from points alone. Both functions open objects through
' ObjectId.GetObject, so they must run inside an open transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports ACA = Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Diagnostics

Public Module SupExtTransform
	''' <summary>
	''' Picks the Case by ObjectClass.Name and opens the object for read only. The result is empty
	''' for class names with no matching Case and for cases that add nothing.
	''' </summary>
	Public Function GetPoints(ByVal ChkOid As ObjectId) As List(Of Point3d)
		Dim RetVal As New List(Of Point3d)
		Select Case ChkOid.ObjectClass.Name
			Case "AcDbAlignedDimension"
				' Order is dimension line point, then the first and second extension line points,
				' matching indexes 0 to 2 in SetPoints.
				Using ChkObj As AlignedDimension = CType(ChkOid.GetObject(OpenMode.ForRead), AlignedDimension)
					RetVal.Add(ChkObj.DimLinePoint)
					RetVal.Add(ChkObj.XLine1Point)
					RetVal.Add(ChkObj.XLine2Point)
				End Using
			Case "AcDbArc"
				Using ChkObj As Arc = CType(ChkOid.GetObject(OpenMode.ForRead), Arc)
					RetVal.Add(ChkObj.Center)
					RetVal.Add(ChkObj.StartPoint)
					RetVal.Add(ChkObj.EndPoint)
				End Using
			Case "AcDbBlockReference"
				Using ChkObj As BlockReference = CType(ChkOid.GetObject(OpenMode.ForRead), BlockReference)
					RetVal.Add(ChkObj.Position)
				End Using
			Case "AcDbCircle"
				Using ChkObj As Circle = CType(ChkOid.GetObject(OpenMode.ForRead), Circle)
					RetVal.Add(ChkObj.Center)
					' The second point comes from PntPolar using the center and radius. SetPoints
					' turns its distance from the center back into the radius, so scaling both
					' points by 2 doubles the circle.
					RetVal.Add(SupExtMath.PntPolar(ChkObj.Center, 45.0, ChkObj.Radius, Double.MinValue))
				End Using
			Case "AcDbEllipse"

			Case "AcDbFace"
				Using ChkObj As Face = CType(ChkOid.GetObject(OpenMode.ForRead), Face)
					For i As Integer = 0 To 3
						RetVal.Add(ChkObj.GetVertexAt(i))
					Next
				End Using
			Case "AcDbGeoPositionMarker"
				Using ChkObj As GeoPositionMarker = CType(ChkOid.GetObject(OpenMode.ForRead), GeoPositionMarker)
					RetVal.Add(ChkObj.GeoPosition)
				End Using
			Case "AcDbHatch"
				Using ChkObj As Hatch = CType(ChkOid.GetObject(OpenMode.ForRead), Hatch)
					' Only polyline loops give points, each vertex lifted to 3D with the hatch
					' Elevation as Z, and loops appended in loop order.
					Dim TmpNor As Plane = ChkObj.GetPlane
					For i As Integer = 0 To ChkObj.NumberOfLoops - 1
						Dim TmpLop As HatchLoop = ChkObj.GetLoopAt(i)
						If TmpLop.IsPolyline = True Then
							For Each TmpBlg As BulgeVertex In TmpLop.Polyline
								RetVal.Add(New Point3d(TmpBlg.Vertex.X, TmpBlg.Vertex.Y, ChkObj.Elevation))
							Next
						Else
							For Each TmpCrv As Curve2d In TmpLop.Curves
								Select Case True
									Case TypeOf TmpCrv Is LineSegment2d
									Case TypeOf TmpCrv Is CircularArc2d
									Case TypeOf TmpCrv Is EllipticalArc2d
									Case TypeOf TmpCrv Is NurbCurve2d
								End Select
							Next
						End If
					Next
				End Using
			Case "AcDbMLeader"
				Using ChkObj As MLeader = CType(ChkOid.GetObject(OpenMode.ForRead), MLeader)
					' Only the first vertex of the first leader line is taken, and only when there
					' is at least one leader line.
					If ChkObj.LeaderLineCount > 0 Then RetVal.Add(ChkObj.GetVertex(0, 0))
				End Using
			Case "AcDbMline"
				Using ChkObj As Mline = CType(ChkOid.GetObject(OpenMode.ForRead), Mline)
					For i As Integer = 0 To ChkObj.NumberOfVertices - 1
						RetVal.Add(ChkObj.VertexAt(i))
					Next
				End Using
			Case "AcDbMText"
				Using ChkObj As MText = CType(ChkOid.GetObject(OpenMode.ForRead), MText)
					RetVal.Add(ChkObj.Location)
				End Using
			Case "AcDbLine"
				Using ChkObj As Line = CType(ChkOid.GetObject(OpenMode.ForRead), Line)
					RetVal.Add(ChkObj.StartPoint)
					RetVal.Add(ChkObj.EndPoint)
				End Using
			Case "AcDbPdfReference"
				Using ChkObj As PdfReference = CType(ChkOid.GetObject(OpenMode.ForRead), PdfReference)
					RetVal.Add(ChkObj.Position)
				End Using
			Case "AcDbPoint"
				Using ChkObj As DBPoint = CType(ChkOid.GetObject(OpenMode.ForRead), DBPoint)
					RetVal.Add(ChkObj.Position)
				End Using
			Case "AcDbPolyFaceMesh"
				Using ChkObj As PolyFaceMesh = CType(ChkOid.GetObject(OpenMode.ForRead), PolyFaceMesh)
					' Iterating the mesh yields both vertex and face records, and only vertex
					' positions are collected. The order they come in is the order SetPoints
					' relies on.
					For Each FtrOid As ObjectId In ChkObj
						Dim FtrEnt As DBObject = FtrOid.GetObject(OpenMode.ForRead)
						If TypeOf FtrEnt Is PolyFaceMeshVertex Then
							Using FtrVxr As PolyFaceMeshVertex = CType(FtrEnt, PolyFaceMeshVertex)
								RetVal.Add(FtrVxr.Position)
							End Using
						End If
					Next
				End Using
			Case "AcDbPolygonMesh"
				Using ChkObj As PolygonMesh = CType(ChkOid.GetObject(OpenMode.ForRead), PolygonMesh)
					' Only simple meshes give points; any other mesh type returns an empty list.
					If ChkObj.PolyMeshType = PolyMeshType.SimpleMesh Then
						For Each FtrOid As ObjectId In ChkObj
							Dim FtrEnt As Entity = CType(FtrOid.GetObject(OpenMode.ForRead), Entity)
							If TypeOf FtrEnt Is PolygonMeshVertex Then
								Dim FtrVxr As PolygonMeshVertex = CType(FtrEnt, PolygonMeshVertex)
								RetVal.Add(FtrVxr.Position)
							End If
						Next
					End If
				End Using
			Case "AcDbPolyline"
				Using ChkObj As Polyline = CType(ChkOid.GetObject(OpenMode.ForRead), Polyline)
					For i As Integer = 0 To ChkObj.NumberOfVertices - 1
						RetVal.Add(ChkObj.GetPoint3dAt(i))
					Next
				End Using
			Case "AcDb2dPolyline"
				Using ChkObj As Polyline2d = CType(ChkOid.GetObject(OpenMode.ForRead), Polyline2d)
					For Each VxrOid As ObjectId In ChkObj
						' Erased vertex ids are skipped here and in SetPoints, so list index i
						' still maps to the i-th live vertex.
						If Not VxrOid.IsErased Then
							Using VxrEnt As Vertex2d = CType(VxrOid.GetObject(OpenMode.ForRead), Vertex2d)
								RetVal.Add(VxrEnt.Position)
							End Using
						End If
					Next
				End Using
			Case "AcDb3dPolyline"
				Using ChkObj As Polyline3d = CType(ChkOid.GetObject(OpenMode.ForRead), Polyline3d)
					For Each VxrOid As ObjectId In ChkObj
						If Not VxrOid.IsErased Then
							Using VxrEnt As PolylineVertex3d = CType(VxrOid.GetObject(OpenMode.ForRead), PolylineVertex3d)
								RetVal.Add(VxrEnt.Position)
							End Using
						End If
					Next
				End Using
			Case "AcDbRasterImage"
				Using ChkObj As RasterImage = CType(ChkOid.GetObject(OpenMode.ForRead), RasterImage)
					' The whole list is replaced by the corner list. SetPoints reads index 0 as
					' the origin, index 1 along the height and index 3 along the width.
					RetVal = SupExtRasterRef.Corners(ChkObj)
				End Using
			Case "AcDbSolid"
				Using ChkObj As Solid = CType(ChkOid.GetObject(OpenMode.ForRead), Solid)
					For i As Integer = 0 To 3
						RetVal.Add(ChkObj.GetPointAt(i))
					Next
				End Using
			Case "AcDbSubDMesh"
				Using ChkObj As SubDMesh = CType(ChkOid.GetObject(OpenMode.ForRead), SubDMesh)
					RetVal.AddRange(SupExtPntCollection.ToList3D(ChkObj.Vertices))
				End Using
			Case "AcDbSpline"
				Using ChkObj As Spline = CType(ChkOid.GetObject(OpenMode.ForRead), Spline)
					' Control points take precedence and fit points are used only when there are
					' none. SetPoints applies the same precedence, so the list lines up.
					If ChkObj.NumControlPoints > 0 Then
						For i As Integer = 0 To ChkObj.NumControlPoints - 1
							RetVal.Add(ChkObj.GetControlPointAt(i))
						Next
					ElseIf ChkObj.NumFitPoints > 0 Then
						For i As Integer = 0 To ChkObj.NumFitPoints - 1
							RetVal.Add(ChkObj.GetFitPointAt(i))
						Next
					End If
				End Using
			Case "AcDbText"
				Using ChkObj As DBText = CType(ChkOid.GetObject(OpenMode.ForRead), DBText)
					RetVal.Add(ChkObj.Position)
					RetVal.Add(ChkObj.AlignmentPoint)
					' Third point is Position moved by Height; SetPoints takes its distance from
					' Position as the new height (2.5 scaled by 2 gives 5).
					RetVal.Add(SupExtMath.PntPolar(RetVal.Item(0), 0.0, ChkObj.Height, Double.MinValue))
				End Using
			Case "AeccDbCatchmentArea"
				Using ChkObj As Autodesk.Civil.DatabaseServices.Catchment = CType(ChkOid.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Catchment)
					RetVal.AddRange(SupExtPntCollection.ToList3D(ChkObj.BoundaryPolyline3d))
				End Using
			Case "AeccDbCogoPoint"
				Using ChkObj As Autodesk.Civil.DatabaseServices.CogoPoint = CType(ChkOid.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.CogoPoint)
					RetVal.Add(ChkObj.Location)
				End Using
			Case Else
				' Debug.Print only runs in debug builds. The class name is printed and an empty
				' list is returned.
				Debug.Print(ChkOid.ObjectClass.Name)
		End Select
		Return RetVal
	End Function

	''' <summary>
	''' PntLst must hold at least as many points as the matching Case indexes, in GetPoints order.
	''' AvgScl defaults to 1.0, which leaves scaled sizes unchanged. Returns True only when the
	''' matched Case sets RetVal; otherwise it returns False.
	''' </summary>
	Public Function SetPoints(ByVal ChkOid As ObjectId, ByVal PntLst As List(Of Point3d), Optional ByVal AvgScl As Double = 1.0) As Boolean
		Dim RetVal As Boolean = False
		Select Case ChkOid.ObjectClass.Name
			Case "AcDbAlignedDimension"
				Using ChkObj As AlignedDimension = CType(ChkOid.GetObject(OpenMode.ForWrite), AlignedDimension)
					ChkObj.DimLinePoint = PntLst(0)
					ChkObj.XLine1Point = PntLst(1)
					ChkObj.XLine2Point = PntLst(2)
				End Using
			Case "AcDbArc"
				Using ChkObj As Arc = CType(ChkOid.GetObject(OpenMode.ForWrite), Arc)
					ChkObj.Center = PntLst(0)
					' Angles are rebuilt from center to start and end points, and the radius is
					' the mean of both distances, because an uneven transform can leave them
					' unequal. For center (0,0), start (2,0) and end (0,4), the radius is 3.
					ChkObj.StartAngle = SupExtMath.AngleMath(PntLst(0), PntLst(1))
					ChkObj.EndAngle = SupExtMath.AngleMath(PntLst(0), PntLst(2))
					ChkObj.Radius = (SupExtMath.Distance(PntLst(0), PntLst(1), False) + SupExtMath.Distance(PntLst(0), PntLst(2), False)) / 2.0
				End Using
				RetVal = True
			Case "AcDbBlockReference"
				Using ChkObj As BlockReference = CType(ChkOid.GetObject(OpenMode.ForWrite), BlockReference)
					' Only X and Y are moved, so the insertion Z is kept. Moving (10,5,2) to
					' (12,8,7) gives a displacement of (2,3,0), and Z stays 2.
					Dim OfsVec As New Vector3d(PntLst(0).X - ChkObj.Position.X,
											   PntLst(0).Y - ChkObj.Position.Y, 0.0)
					ChkObj.TransformBy(Matrix3d.Displacement(OfsVec))
					' Scaling happens about the new position, so it does not shift the block away
					' from the target point.
					ChkObj.TransformBy(Matrix3d.Scaling(AvgScl, PntLst(0)))
				End Using
				RetVal = True
			Case "AcDbCircle"
				Using ChkObj As Circle = CType(ChkOid.GetObject(OpenMode.ForWrite), Circle)
					ChkObj.Center = PntLst(0)
					ChkObj.Radius = SupExtMath.Distance(ChkObj.Center, PntLst(1), False)
				End Using
				RetVal = True
			Case "AcDbEllipse"

			Case "AcDbFace"
				Using ChkObj As Face = CType(ChkOid.GetObject(OpenMode.ForWrite), Face)
					For i As Integer = 0 To 3
						ChkObj.SetVertexAt(i, PntLst(i))
					Next
				End Using
				RetVal = True
			Case "AcDbHatch"
				' FndLop is a running index into PntLst across all polyline loops, matching the
				' order GetPoints appends them; the Z of each point is dropped.
				Dim FndLop As Integer = 0
				Using ChkObj As Hatch = CType(ChkOid.GetObject(OpenMode.ForWrite), Hatch)
					For i As Integer = 0 To ChkObj.NumberOfLoops - 1
						Dim TmpLop As HatchLoop = ChkObj.GetLoopAt(i)
						Dim LopTyp As HatchLoopTypes = ChkObj.LoopTypeAt(i)
						If (ChkObj.LoopTypeAt(i) And True) Then
							For j As Integer = 0 To TmpLop.Polyline.Count - 1
								Dim TmpPnt As New Point2d(PntLst(FndLop).X, PntLst(FndLop).Y)
								TmpLop.Polyline.Item(j).Vertex = TmpPnt
								FndLop += 1
							Next
							' The edited loop is written back and the hatch re-evaluated
							' afterward, so the fill follows the moved boundary.
							ChkObj.SetLoopAt(i, TmpLop)
						Else
							For Each TmpCrv As Curve2d In TmpLop.Curves
								Select Case True
									Case TypeOf TmpCrv Is LineSegment2d
									Case TypeOf TmpCrv Is CircularArc2d
									Case TypeOf TmpCrv Is EllipticalArc2d
									Case TypeOf TmpCrv Is NurbCurve2d
								End Select
							Next
						End If
					Next
					ChkObj.EvaluateHatch(True)
					ChkObj.Visible = False : ChkObj.Visible = True
				End Using
			Case "AcDbLine"
				Using ChkObj As Line = CType(ChkOid.GetObject(OpenMode.ForWrite), Line)
					ChkObj.StartPoint = PntLst(0)
					ChkObj.EndPoint = PntLst(1)
				End Using
				RetVal = True
			Case "AcDbGeoPositionMarker"
				Dim ChkObj As GeoPositionMarker = CType(ChkOid.GetObject(OpenMode.ForWrite), GeoPositionMarker)
				Dim OfsVec As New Vector3d(PntLst(0).X - ChkObj.GeoPosition.X, PntLst(0).Y - ChkObj.GeoPosition.Y, 0.0)
				ChkObj.TransformBy(Matrix3d.Displacement(OfsVec))
				' Scales about the marker's position after the move, so the moved location stays
				' fixed.
				ChkObj.TransformBy(Matrix3d.Scaling(AvgScl, ChkObj.GeoPosition))
				RetVal = True
			Case "AcDbMLeader"
				Using ChkObj As MLeader = CType(ChkOid.GetObject(OpenMode.ForWrite), MLeader)
					ChkObj.SetFirstVertex(0, PntLst(0))
				End Using
			Case "AcDbMline"
				Using ChkObj As Mline = CType(ChkOid.GetObject(OpenMode.ForWrite), Mline)
					For i As Integer = 0 To ChkObj.NumberOfVertices - 1
						' Vertices are moved one by one by index, so PntLst needs at least
						' NumberOfVertices points.
						ChkObj.MoveVertexAt(i, PntLst(i))
					Next
					SupExtEntity.Update(ChkObj)
				End Using
				RetVal = True
			Case "AcDbMText"
				Using ChkObj As MText = CType(ChkOid.GetObject(OpenMode.ForWrite), MText)
					' Scaling about the current location before moving leaves the location
					' unchanged; the next line then places the text exactly at PntLst(0).
					ChkObj.TransformBy(Matrix3d.Scaling(AvgScl, ChkObj.Location))
					ChkObj.Location = PntLst(0)
				End Using
				RetVal = True
			Case "AcDbPdfReference"
				Using ChkObj As PdfReference = CType(ChkOid.GetObject(OpenMode.ForWrite), PdfReference)
					ChkObj.TransformBy(Matrix3d.Scaling(AvgScl, ChkObj.Position))
					ChkObj.Position = PntLst(0)
				End Using
				RetVal = True
			Case "AcDbPoint"
				Using ChkObj As DBPoint = CType(ChkOid.GetObject(OpenMode.ForWrite), DBPoint)
					ChkObj.Position = PntLst(0)
				End Using
				RetVal = True
			Case "AcDbPolyFaceMesh"
				Using ChkObj As PolyFaceMesh = CType(ChkOid.GetObject(OpenMode.ForWrite), PolyFaceMesh)
					Dim SetCtr As Integer = 0
					' SetCtr advances only on vertex records, skipping face records, so it follows
					' the same sequence GetPoints produced.
					For Each FtrOid As ObjectId In ChkObj
						Using FtrEnt As DBObject = FtrOid.GetObject(OpenMode.ForWrite)
							If TypeOf FtrEnt Is PolyFaceMeshVertex Then
								Dim FtrVxr As PolyFaceMeshVertex = CType(FtrEnt, PolyFaceMeshVertex)
								FtrVxr.Position = PntLst(SetCtr)
								SetCtr += 1
							End If
						End Using
					Next
				End Using
				RetVal = True
			Case "AcDbPolygonMesh"
				Using ChkObj As PolygonMesh = CType(ChkOid.GetObject(OpenMode.ForWrite), PolygonMesh)
					' Non-simple meshes are left untouched, matching the empty list GetPoints
					' returns for them.
					If ChkObj.PolyMeshType = PolyMeshType.SimpleMesh Then
						Dim SetCtr As Integer = 0
						For Each FtrOid As ObjectId In ChkObj
							Dim FtrEnt As Entity = CType(FtrOid.GetObject(OpenMode.ForWrite), Entity)
							If TypeOf FtrEnt Is PolygonMeshVertex Then
								Dim FtrVxr As PolygonMeshVertex = CType(FtrEnt, PolygonMeshVertex)
								FtrVxr.Position = PntLst(SetCtr)
								SetCtr += 1
							End If
						Next
					End If
				End Using
			Case "AcDbPolyline"
				Using ChkObj As Polyline = CType(ChkOid.GetObject(OpenMode.ForWrite), Polyline)
					For i As Integer = 0 To PntLst.Count - 1
						' Points are taken as 2D, and a lightweight polyline has one elevation, so
						' the first point's Z is used. With Z values 4.0 and 6.0 the elevation
						' becomes 4.0.
						ChkObj.SetPointAt(i, New Point2d(PntLst(i).X, PntLst(i).Y))
					Next
					ChkObj.Elevation = PntLst(0).Z
					' Width is scaled only when a constant width is set, so zero-width polylines
					' stay at zero.
					If ChkObj.ConstantWidth > 0.0 Then ChkObj.ConstantWidth *= AvgScl
				End Using
				RetVal = True
			Case "AcDb2dPolyline"
				Using ChkObj As Polyline2d = CType(ChkOid.GetObject(OpenMode.ForWrite), Polyline2d)
					Dim SetCtr As Integer = 0
					For Each VxrOid As ObjectId In ChkObj
						If Not VxrOid.IsErased Then
							' SetCtr is advanced only after a live vertex is written, keeping it
							' aligned with GetPoints, which skipped erased ones too.
							Using VxrEnt As Vertex2d = CType(VxrOid.GetObject(OpenMode.ForWrite), Vertex2d)
								VxrEnt.Position = PntLst(SetCtr)
							End Using
							SetCtr += 1
						End If
					Next
					' Width is multiplied by the average scale.
					ChkObj.ConstantWidth *= AvgScl
				End Using
				RetVal = True
			Case "AcDb3dPolyline"
				Using ChkObj As Polyline3d = CType(ChkOid.GetObject(OpenMode.ForWrite), Polyline3d)
					Dim SetCtr As Integer = 0
					For Each VxrOid As ObjectId In ChkObj
						If Not VxrOid.IsErased Then
							Using VxrEnt As PolylineVertex3d = CType(VxrOid.GetObject(OpenMode.ForWrite), PolylineVertex3d)
								VxrEnt.Position = PntLst(SetCtr)
							End Using
							SetCtr += 1
						End If
					Next
				End Using
				RetVal = True
			Case "AcDbRasterImage"
				Using ChkObj As RasterImage = CType(ChkOid.GetObject(OpenMode.ForWrite), RasterImage)
					' Rotation is the angle from the origin corner to the width corner. Width is
					' the distance from index 0 to index 3, and height the distance from index 0
					' to index 1.
					ChkObj.Rotation = SupExtMath.AngleMath(PntLst(0), PntLst(3))
					Dim NewWid As Double = SupExtMath.Distance(PntLst(0), PntLst(3), False)
					Dim NewHit As Double = SupExtMath.Distance(PntLst(0), PntLst(1), False)
					Dim NewPnt As Point3d = PntLst(0)
					Dim NewUvc As Vector3d, NewVvc As Vector3d
					If (ChkObj.Rotation = 0.0) Then
						NewUvc = New Vector3d(NewWid, 0.0, 0.0)
						NewVvc = New Vector3d(0.0, NewHit, 0.0)
					Else
						Dim TmpDbl As Double
						' The width vector (NewWid,0) and the height vector (0,NewHit) are rotated
						' by Rotation. For 90 degrees, width 4 and height 2, U becomes (0,4,0) and
						' V becomes (-2,0,0). The zero branch gives the same result without
						' trigonometry.
						TmpDbl = (Math.Cos(ChkObj.Rotation) * NewWid) - (Math.Sin(ChkObj.Rotation) * 0.0)
						NewUvc = New Vector3d(TmpDbl, (Math.Sin(ChkObj.Rotation) * NewWid) + (Math.Cos(ChkObj.Rotation) * 0.0), 0.0)
						TmpDbl = (Math.Cos(ChkObj.Rotation) * 0.0) - (Math.Sin(ChkObj.Rotation) * NewHit)
						NewVvc = New Vector3d(TmpDbl, (Math.Sin(ChkObj.Rotation) * 0.0) + (Math.Cos(ChkObj.Rotation) * NewHit), 0.0)
					End If
					' Origin, U and V together set position, size and rotation in one assignment.
					ChkObj.Orientation = New CoordinateSystem3d(NewPnt, NewUvc, NewVvc)
				End Using
				RetVal = True
			Case "AcDbSolid"
				Using ChkObj As Solid = CType(ChkOid.GetObject(OpenMode.ForWrite), Solid)
					For i As Integer = 0 To 3
						' Points are written back in the same 0 to 3 order GetPointAt read them.
						ChkObj.SetPointAt(i, PntLst(i))
					Next
				End Using
				RetVal = True
			Case "AcDbSpline"
				Using ChkObj As Spline = CType(ChkOid.GetObject(OpenMode.ForWrite), Spline)
					If ChkObj.NumControlPoints > 0 Then
						For i As Integer = 0 To ChkObj.NumControlPoints - 1
							ChkObj.SetControlPointAt(i, PntLst(i))
						Next
					ElseIf ChkObj.NumFitPoints > 0 Then
						For i As Integer = 0 To ChkObj.NumFitPoints - 1
							ChkObj.SetFitPointAt(i, PntLst(i))
						Next
					End If
				End Using
				RetVal = True
			Case "AcDbSubDMesh"
				Using ChkObj As SubDMesh = CType(ChkOid.GetObject(OpenMode.ForWrite), SubDMesh)
					' The vertex collection is refilled from PntLst while the face array and
					' smooth level are kept. The face array refers to vertices by index, so the
					' list must hold the same number of points in the same order.
					Dim NewVxr As Point3dCollection = ChkObj.Vertices
					NewVxr.Clear()
					For i As Integer = 0 To PntLst.Count - 1
						NewVxr.Add(PntLst(i))
					Next
					ChkObj.SetSubDMesh(NewVxr, ChkObj.FaceArray, ChkObj.SmoothLevel)
				End Using
			Case "AcDbText"
				Using ChkObj As DBText = CType(ChkOid.GetObject(OpenMode.ForWrite), DBText)
					ChkObj.Position = PntLst(0)
					' The alignment point is written only for justifications other than BaseLeft.
					If ChkObj.Justify <> AttachmentPoint.BaseLeft Then ChkObj.AlignmentPoint = PntLst(1)
					ChkObj.Height = SupExtMath.Distance(PntLst(0), PntLst(2), False)
				End Using
				RetVal = True
			Case "AeccDbCogoPoint"
				Using ChkObj As Autodesk.Civil.DatabaseServices.CogoPoint = CType(ChkOid.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.CogoPoint)
					' Civil 3D coordinates map Y to Northing, X to Easting and Z to Elevation,
					' taken from the single point GetPoints returned.
					ChkObj.Northing = PntLst(0).Y
					ChkObj.Easting = PntLst(0).X
					ChkObj.Elevation = PntLst(0).Z
				End Using
			Case Else
		End Select
		Return RetVal
	End Function

End Module
