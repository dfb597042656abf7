' Three commands in this module create, draw or prune survey points through the Points collection.
' ConvertNodes reads a location from each selected circle, block, point, position marker or
' surface elevation label. It passes the resulting SurveyPoint list to Points.Add and, depending
' on DELOBJ, erases the source entities. DrawLinear collects picked points and builds an arc,
' line, multiline, polyline or spline, storing the chosen object type in the registry. Duplicates
' builds a text key for each selected point, sorts the keys and erases each point whose key equals
' the key of the record kept before it. Each command runs in one transaction that is committed at
' its end.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports DotNetSupp.GenRegistry
Imports ErrorMessageBox
Imports XData

Partial Public Module PntCmdUtils

	Public Sub ConvertNodes()
		SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, HlpTitle)
		SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Convertable Objects ...")
		'
		Dim sstr As String = "CIRCLE,INSERT,POINT,POSITIONMARKER"
		' The DXF start filter takes a comma-separated list of entity names, so the Civil 3D label
		' type is appended to the same string.
		sstr &= ",AECC_SURFACE_ELEVATION_LABEL"
		'
		Dim FltLst As New List(Of TypedValue)
		FltLst.Add(New TypedValue(DxfCode.Start, sstr))
		Dim SlcFlt As New SelectionFilter(FltLst.ToArray)
		'
		Dim PrmSel As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SlcFlt)
		If PrmSel.Status = PromptStatus.OK Then
			'
			Dim LstOid As New List(Of ObjectId)
			Dim LstSvp As New List(Of SurveyPoint)
			With SupExtDatabase.ActDbs.TransactionManager
				Using Trans As Transaction = .StartTransaction
					'
					For Each ObjId As ObjectId In PrmSel.Value.GetObjectIds
						Dim SurPnt As New SurveyPoint
						Dim AcdEnt As Entity = ObjId.GetObject(OpenMode.ForWrite)
						Dim TypNam As String = AcdEnt.GetType.Name
						' Dispatch uses the .NET class name, not the DXF name: INSERT arrives as
						' BlockReference, POINT as DBPoint and POSITIONMARKER as
						' GeoPositionMarker. Any other class leaves Location at its default and is
						' dropped at the check below.
						Select Case TypNam
							Case "BlockReference"
								With DirectCast(AcdEnt, BlockReference)
									SurPnt.Location = .Position
								End With
							Case "Circle"
								With DirectCast(AcdEnt, Circle)
									SurPnt.Location = .Center
								End With
							Case "DBPoint"
								With DirectCast(AcdEnt, DBPoint)
									SurPnt.Location = .Position
								End With
							Case "GeoPositionMarker"
								With DirectCast(AcdEnt, GeoPositionMarker)
									' Only position markers supply a point name and description;
									' the other entity types yield a location alone.
									SurPnt.Point = .Text
									SurPnt.Location = .Position
									SurPnt.RawDescription = .Notes
								End With
							Case "SurfaceElevationLabel"
								With DirectCast(AcdEnt, Autodesk.Civil.DatabaseServices.SurfaceElevationLabel)
									Dim SurElv As Double = 0
									'
									Dim TinLvl As Boolean = (.GeometricExtents.MaxPoint.Z - .GeometricExtents.MinPoint.Z = 0)
									If TinLvl Then
										SurElv = .GeometricExtents.MinPoint.Z
									End If
									'
									Dim FeaObjId As ObjectId = .FeatureId
									Dim TinSfc As Autodesk.Civil.DatabaseServices.Surface
									TinSfc = Trans.GetObject(FeaObjId, OpenMode.ForRead)
									' A location off the surface or a rejected argument is
									' silently ignored, leaving SurElv at the fallback or 0.
									Try
										SurElv = TinSfc.FindElevationAtXY(.Location.X, .Location.Y)
									Catch ex As Autodesk.Civil.PointNotOnEntityException
									Catch ex As ArgumentException
									End Try
									'
									SurPnt.RawDescription = TinSfc.Name
									SurPnt.Location = New Point3d(.Location.X, .Location.Y, SurElv)
								End With
						End Select
						' An exact comparison with the origin, so an entity truly at (0,0,0) is
						' neither converted nor erased.
						If Not SurPnt.Location.Equals(New Point3d) Then
							LstSvp.Add(SurPnt)
							LstOid.Add(ObjId)
						End If
					Next
					' LstOid holds only entities that produced a point, so with DELOBJ above zero
					' only converted sources are erased.
					If Core.Application.GetSystemVariable("DELOBJ") > 0 Then SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, LstOid)
					Points.Add(LstSvp, False, "")
					'
					Trans.Commit()
				End Using
			End With
		End If
	End Sub

	Public Sub DrawLinear()
		SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, HlpTitle)
		'
		With SupExtDatabase.ActDbs.TransactionManager
			Using Trans As Transaction = .StartTransaction
				'
				Dim BlkTbl As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
				'
				Dim StrTyp As New PromptKeywordOptions(vbCrLf & "DS> Object:")
				With StrTyp
					.Keywords.Add("Arc")
					.Keywords.Add("Line")
					.Keywords.Add("Multiline")
					.Keywords.Add("Polyline")
					.Keywords.Add("Spline")
					.Keywords.Default = RegGetValue("C3DTools", "PntDrwLin", "ObjTyp", "Line")
				End With
				Dim SlcTyp As PromptResult = SupExtEditor.ActEdt.GetKeywords(StrTyp)
				'
				If SlcTyp.Status = PromptStatus.OK Or SlcTyp.Status = PromptStatus.Keyword Then
					Dim ObjTyp As String = SlcTyp.StringResult
					' The choice is stored before drawing, so it becomes the next default even if
					' the picks are cancelled.
					RegPutValue("C3DTools", "PntDrwLin", "ObjTyp", ObjTyp)
					Select Case ObjTyp
						Case "Arc"
							' Each pick after the first is passed the previous pick's location.
							' Any invalid pick ends the command without creating an object.
							Dim StrPik As Points.PickPoint = Points.SelectPoint("DS> First Point:", Nothing)
							If StrPik.ValPik Then
								Dim MidPik As Points.PickPoint = Points.SelectPoint("DS> Second Point:", StrPik.PntLoc)
								If MidPik.ValPik Then
									Dim EndPik As Points.PickPoint = Points.SelectPoint("DS> Third Point:", MidPik.PntLoc)
									If EndPik.ValPik Then
										' The three-point constructor makes an arc that starts at
										' the first pick, passes through the second and ends at
										' the third.
										Dim MyArc As New CircularArc3d(StrPik.PntLoc, MidPik.PntLoc, EndPik.PntLoc)
										Dim NewArc As Arc = SupExtBlockRec.AddArc(BlkTbl, MyArc)
									End If
								End If
							End If
						Case "Line"
							Dim StrPik As Points.PickPoint = Points.SelectPoint("DS> First Point:", Nothing)
							If StrPik.ValPik Then
								Dim EndPik As Points.PickPoint = Points.SelectPoint("DS> Second Point:", StrPik.PntLoc)
								If EndPik.ValPik Then
									' Lines and the later objects go to SupExtEditor.ActSpc, while
									' the arc goes to the model space record opened above.
									SupExtBlockRec.AddLine(SupExtEditor.ActSpc, StrPik.PntLoc, EndPik.PntLoc)
								End If
							End If
						Case Else
							Dim StrPik As Points.PickPoint = Points.SelectPoint("DS> Begin Point:", Nothing)
							If StrPik.ValPik Then
								Dim AlignFinish As Boolean = False
								Dim LnePnt As New List(Of Point3d)(New Point3d() {StrPik.PntLoc})
								' The loop ends at the first invalid pick. After each valid pick,
								' the temporary vectors are cleared and redrawn in color 7 through
								' every point so far.
								Do Until AlignFinish
									Dim NxtPik As Points.PickPoint = Points.SelectPoint("DS> Next Point:", LnePnt.Item(LnePnt.Count - 1))
									If NxtPik.ValPik Then
										LnePnt.Add(NxtPik.PntLoc)
										SupExtEditor.DrawClear(SupExtEditor.ActEdt)
										SupExtEditor.DrawLines(SupExtEditor.ActEdt, LnePnt, 7)
									Else
										AlignFinish = True
									End If
								Loop
								SupExtEditor.DrawClear(SupExtEditor.ActEdt)
								' At least two points are needed, so a single begin point creates
								' nothing.
								If LnePnt.Count > 1 Then
									' When OSNAPZ is 1, the points are flattened to the current
									' ELEVATION before the object is built.
									If Core.Application.GetSystemVariable("OSNAPZ") = 1 Then SupExtPoint3d.Flatten(LnePnt, CDbl(Core.Application.GetSystemVariable("ELEVATION")))
									Select Case ObjTyp
										Case "Multiline"
											SupExtBlockRec.AddMline(SupExtEditor.ActSpc, LnePnt)
										Case "Polyline"
											' A flat point list gives a lightweight polyline;
											' otherwise a 3D polyline is created.
											If SupExtPoint3d.IsFlat(LnePnt, -1) Then
												SupExtBlockRec.AddLwPolyline(SupExtEditor.ActSpc, LnePnt, Nothing)
											Else
												SupExtBlockRec.Add3dPolyline(SupExtEditor.ActSpc, LnePnt)
											End If
										Case "Spline"
											SupExtBlockRec.AddSpline(SupExtEditor.ActSpc, LnePnt)
									End Select
								End If
							End If

					End Select
				End If
				Trans.Commit()
			End Using
		End With


	End Sub

	Public Sub Duplicates()
		SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, HlpTitle)
		'
		With SupExtDatabase.ActDbs.TransactionManager
			Using Trans As Transaction = .StartTransaction
				'
				SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Points to Evaluate ...", True)
				'
				Dim LstSvp As List(Of SurveyPoint) = Points.SelectPoints("")
				' Comparison needs at least two points; otherwise only the message at the end is
				' shown.
				If LstSvp.Count > 1 Then
					'
					SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & LstSvp.Count.ToString & ") Points Selected.", True)
					'
					Dim DesOpt As New PromptKeywordOptions(vbCrLf & "DS> Descriptions Must Match:")
					With DesOpt
						.Keywords.Add("Yes")
						.Keywords.Add("No")
						.Keywords.Default = RegGetValue("C3DTools", "PntEdtDup", "DesOpt", "Yes")
						.AllowNone = True
					End With
					Dim SlcDes As PromptResult = SupExtEditor.ActEdt.GetKeywords(DesOpt)
					'
					If SlcDes.Status = PromptStatus.OK Then
						Dim ElvOpt As New PromptKeywordOptions(vbCrLf & "DS> Consider Elevation:")
						With ElvOpt
							.Keywords.Add("Yes")
							.Keywords.Add("No")
							.Keywords.Default = RegGetValue("C3DTools", "PntEdtDup", "ElvOpt", "Yes")
						End With
						Dim SlcElv As PromptResult = SupExtEditor.ActEdt.GetKeywords(ElvOpt)
						'
						If SlcElv.Status = PromptStatus.OK Then
							' Both answers are saved only after both prompts return OK.
							RegPutValue("C3DTools", "PntEdtDup", "DesOpt", SlcDes.StringResult)
							RegPutValue("C3DTools", "PntEdtDup", "ElvOpt", SlcElv.StringResult)
							'
							Dim LupPrc As Integer = CInt(Core.Application.GetSystemVariable("LUPREC"))
							' The mask rounds coordinates to the current linear precision. With
							' LUPREC 2 it is "0000000000.00", so northings 1000.004 and 1000.001
							' both become "0000001000.00" and count as equal. With LUPREC 0, only
							' whole units are compared.
							Dim DimStr As String = CStr(IIf(LupPrc = 0, "0000000000", "0000000000." & StrDup(LupPrc, "0")))
							'
							Dim DupRec As New List(Of DupRecType)
							'
							For Each Rec As SurveyPoint In LstSvp
								Dim KeyFld As String = ""
								If SlcElv.StringResult = "Yes" Then
									' Fields are joined with "¦". The description is trimmed so
									' that surrounding spaces do not make otherwise equal points
									' differ.
									KeyFld = Format(Rec.Northing, DimStr) & "¦" & Format(Rec.Easting, DimStr) & "¦" & Format(Rec.Elevation, DimStr)
								Else
									KeyFld = Format(Rec.Northing, DimStr) & "¦" & Format(Rec.Easting, DimStr)
								End If
								If SlcDes.StringResult = "Yes" Then
									KeyFld &= "¦" & Trim(Rec.RawDescription)
								End If
								'
								Dim NewRec As New DupRecType
								With NewRec
									.KeyStr = KeyFld
									.PntOid = Rec.ObjectId
									.PntNam = Rec.Point
								End With
								DupRec.Add(NewRec)
							Next
							'
							DupRec.Sort(AddressOf DupRecComp)
							'
							Dim LstNam As New List(Of String)
							Dim LstOid As New List(Of ObjectId)
							'
							Dim PrvRec As DupRecType = DupRec.Item(0)
							For XrfCnt As Integer = 1 To DupRec.Count - 1
								Dim CurRec As DupRecType = DupRec.Item(XrfCnt)
								If CurRec.KeyStr = PrvRec.KeyStr Then
									'Duplicate - Mark For Delete
									LstOid.Add(CurRec.PntOid)
									LstNam.Add(CurRec.PntNam)
								Else
									'New Record - Reset Previous Key
									PrvRec = CurRec
								End If
							Next
							If LstOid.Count > 0 Then
								SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Removing Duplicates: " & Points.RangeString(LstNam), True)
								' Erasing goes through ObjectErase using the collected ids, while
								' the names are only used for the message.
								SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, LstOid)
								'
							Else
								' LstNam is empty here, so the range text adds nothing to the
								' message.
								SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Qualifying Duplicates Found !!!" & Points.RangeString(LstNam), True)
							End If

						End If
					End If
				Else
					SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Insufficient Number of Points to Compare !!!", True)
				End If
				'
				Trans.Commit()
			End Using
		End With
	End Sub

End Module
