Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Module SupExtBlockRef

	''' <summary>
	''' Puts the horizontal text readable on the screen
	''' </summary>
	''' <param name="BlkRef">The BlockReference</param>
	<System.Runtime.CompilerServices.Extension()> _
	Public Sub AttrOrient(ByVal BlkRef As BlockReference)
		' The caller must have a transaction open, because attributes are opened for write.
		For Each objId As ObjectId In BlkRef.AttributeCollection
			Dim att As AttributeReference = objId.GetObject(OpenMode.ForWrite)
			If att.HorizontalMode = TextHorizontalMode.TextCenter AndAlso att.VerticalMode = TextVerticalMode.TextVerticalMid Then
				' Rotations above 90° up to and including 270° are turned half a circle so the
				' text reads left to right, e.g. 3.0 rad becomes about 6.14 rad. Only
				' middle-center attributes are checked.
				If att.Rotation > Math.PI / 2 AndAlso att.Rotation <= Math.PI * 3 / 2 Then
					att.Rotation += Math.PI
				End If
			End If
		Next
	End Sub
	''' <summary>
	''' Dynamic block returns U200 so we have to use DynamicBlockTableRecord.
	''' </summary>
	''' <param name="BlkRef">The BlockReference</param>
	''' <returns>The Name of the referenced Block</returns>
	<System.Runtime.CompilerServices.Extension()> _
	Public Function EffectiveName(ByVal BlkRef As BlockReference) As String
		Dim EffBTR As BlockTableRecord = Nothing

		' A dynamic block whose properties were changed references an anonymous "*U" copy, so its
		' name comes from the dynamic definition instead.
		If BlkRef.IsDynamicBlock Or BlkRef.Name.StartsWith("*U", StringComparison.InvariantCultureIgnoreCase) Then
			EffBTR = BlkRef.DynamicBlockTableRecord.GetObject(OpenMode.ForRead)
		Else
			EffBTR = BlkRef.BlockTableRecord.GetObject(OpenMode.ForRead)
		End If
		Return EffBTR.Name
	End Function
	''' <summary>
	''' Explodes the block reference creating new elements. Attributes are exploded as texts.
	''' </summary>
	''' <param name="BlkRef">The block reference</param>
	''' <param name="DelOld">TRue if you want to erase the original block</param>
	''' <returns>The objects generated</returns>
	<System.Runtime.CompilerServices.Extension()> _
	Public Function ExplodedObjects(ByVal BlkRef As BlockReference, Optional ByVal DelOld As Boolean = True) As List(Of Entity)
		Dim objLst As New List(Of Entity)
		' GetObject needs an open transaction. Commit keeps the scale change and the erase. The
		' returned clones are not in the database, so the caller must append or dispose them.
		Using myT As Transaction = BlkRef.Database.TransactionManager.StartTransaction
			'-> Manage non-uniform scale
			If BlkRef.ScaleFactors.X = BlkRef.ScaleFactors.Y Then
				If Not BlkRef.ScaleFactors.Z.Equals(BlkRef.ScaleFactors.X) Then
					BlkRef.UpgradeOpen()
					Dim NewScale As Double = BlkRef.ScaleFactors.X
					BlkRef.ScaleFactors = New Scale3d(NewScale, NewScale, NewScale)
				End If
			End If
			'-> Explode
			ExplodedRecursive(BlkRef, BlkRef.BlockTransform, objLst)
			'-> delete block
			If DelOld Then
				BlkRef.UpgradeOpen()
				BlkRef.Erase()
			End If
			myT.Commit()
		End Using
		Return objLst
	End Function
	Private Sub ExplodedRecursive(ByVal BlkRef As BlockReference, ByVal UseMat As Matrix3d, ByRef AppLst As List(Of Entity))
		Dim myBTR As BlockTableRecord = BlkRef.BlockTableRecord.GetObject(OpenMode.ForRead)
		For Each idEnt As ObjectId In myBTR
			Dim ent As DBObject = idEnt.GetObject(OpenMode.ForRead)
			Dim cln As Entity = TryCast(ent.Clone, Entity)
			If TypeOf cln Is BlockReference Then
				Dim BRef As BlockReference = cln
				' The nested transform is multiplied onto the parent one so nested entities land
				' in the outer block's space. The nested reference itself is not added, only its
				' contents.
				ExplodedRecursive(BRef, BRef.BlockTransform.PreMultiplyBy(UseMat), AppLst)
				BRef.Dispose()
			ElseIf TypeOf cln Is AttributeDefinition Then
				Try
					'> explode attribute
					cln.TransformBy(UseMat)
					Dim adef As AttributeDefinition = CType(cln, AttributeDefinition)
					Dim Txt As New DBText
					Txt.SetPropertiesFrom(BlkRef)
					Txt.Position = adef.Position
					Txt.HorizontalMode = adef.HorizontalMode
					Txt.VerticalMode = adef.VerticalMode
					' Mode 0 is left. Left-baseline text is placed by Position alone, and every
					' other justification needs AlignmentPoint.
					If Not Txt.VerticalMode = TextVerticalMode.TextBase OrElse Not CInt(Txt.HorizontalMode) = 0 Then
						Txt.AlignmentPoint = adef.AlignmentPoint
					End If
					Txt.Height = adef.Height
					Txt.Rotation = adef.Rotation
					'-> set text
					For Each attId As ObjectId In BlkRef.AttributeCollection
						Dim attRef As AttributeReference = attId.GetObject(OpenMode.ForRead)
						If attRef.Tag = adef.Tag Then
							Txt.TextString = attRef.TextString
							Exit For
						End If
					Next
					AppLst.Add(Txt)
				Catch ex As Exception
				Finally
					cln.Dispose()
				End Try
			Else
				' Invisible entities are dropped.
				If cln.Visible Then
					cln.TransformBy(UseMat)
					cln.SetPropertiesFrom(BlkRef)
					AppLst.Add(cln)
				Else
					cln.Dispose()
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' Returns the list with the block attributes.
	''' </summary>
	''' <param name="BlkRef">The BlockReference</param>
	''' <returns>The Dictionary of Attributes</returns>
	<System.Runtime.CompilerServices.Extension()> _
	Public Function GetAttributes(ByVal BlkRef As BlockReference) As Dictionary(Of String, String)
		Dim attDic As New Dictionary(Of String, String)(System.StringComparer.OrdinalIgnoreCase)
		If BlkRef.AttributeCollection.Count > 0 Then
			Dim atts As AttributeCollection = BlkRef.AttributeCollection
			For Each objId As ObjectId In atts
				Dim att As AttributeReference = objId.GetObject(OpenMode.ForRead)
				' Tags are stored in upper case. Duplicate tags are joined with a space, e.g. "A"
				' and "B" give "A B".
				If attDic.ContainsKey(att.Tag.ToUpper) Then
					attDic(att.Tag.ToUpper) += " " + att.TextString
				Else
					attDic.Add(att.Tag.ToUpper, att.TextString)
				End If
			Next
		End If
		Return attDic
	End Function
	''' <summary>
	''' Returns the list of dynamics properties of a block.
	''' </summary>
	''' <param name="BlkRef">The BlockReference</param>
	''' <returns>The Dictionary of Properties</returns>
	<System.Runtime.CompilerServices.Extension()> _
	Public Function GetProperties(ByVal BlkRef As BlockReference) As Dictionary(Of String, String)
		Dim prpDic As New Dictionary(Of String, String)
		If BlkRef.IsDynamicBlock Then
			Dim dynDic As DynamicBlockReferencePropertyCollection = BlkRef.DynamicBlockReferencePropertyCollection
			For Each prp As DynamicBlockReferenceProperty In dynDic
				' For a repeated property name the first value is kept.
				If Not prpDic.ContainsKey(prp.PropertyName) Then
					prpDic.Add(prp.PropertyName, prp.Value.ToString)
				End If
			Next
		End If
		Return prpDic
	End Function
	''' <summary>
	''' Move the BlockReference to a location
	''' </summary>
	''' <param name="BlkRef">The BlockReference</param>
	''' <param name="NewLoc">The new location in UCS</param>
	<System.Runtime.CompilerServices.Extension()> _
	Public Sub MoveTo(ByVal BlkRef As BlockReference, ByVal NewLoc As Point3d)
		Dim vtMov As Vector3d = BlkRef.Position.GetVectorTo(NewLoc)
		BlkRef.TransformBy(Matrix3d.Displacement(vtMov))
	End Sub
	''' <summary>
	''' Assign attributes to a block.
	''' </summary>
	''' <param name="BlkRef">The BlockReference</param>
	''' <param name="AttDic">The Dictionary with attributes to assign.</param>
	''' <returns></returns>
	<System.Runtime.CompilerServices.Extension()> _
	Public Function SetAttributes(ByVal BlkRef As BlockReference, ByVal AttDic As Dictionary(Of String, String)) As Boolean
		Dim done As Boolean = False
		If BlkRef.AttributeCollection.Count > 0 Then
			Dim atts As AttributeCollection = BlkRef.AttributeCollection
			For Each objId As ObjectId In atts
				Dim att As AttributeReference = objId.GetObject(OpenMode.ForWrite)
				' Keys must be upper case unless the dictionary ignores case, as the one from
				' GetAttributes does. Attributes without a key keep their text.
				If AttDic.ContainsKey(att.Tag.ToUpper) Then
					att.TextString = AttDic(att.Tag.ToUpper)
				End If
			Next
		End If
		Return done
	End Function
	<System.Runtime.CompilerServices.Extension()> _
	Public Sub SetProperties(ByVal BlkRef As BlockReference, ByVal PrpDic As Dictionary(Of String, String))
		If BlkRef.IsDynamicBlock Then
			Dim dynDic As DynamicBlockReferencePropertyCollection = BlkRef.DynamicBlockReferencePropertyCollection
			For Each prp As DynamicBlockReferenceProperty In dynDic
				If PrpDic.ContainsKey(prp.PropertyName) Then
					If Not prp.ReadOnly Then
						Select Case prp.PropertyTypeCode
							Case 1                    '-> string
								If IsNumeric(PrpDic(prp.PropertyName)) Then
									prp.Value = PrpDic(prp.PropertyName)
								Else
									prp.Value = PrpDic(prp.PropertyName)
								End If
							Case 11 '-> Point3d
								Dim strVal As String = PrpDic(prp.PropertyName)
								' A value such as "(1,2,3)" gives Point3d(1, 2, 3). At least three
								' comma-separated parts are required.
								Dim strLst As New List(Of String)(strVal.Replace("(", "").Replace(")", "").Split(","c))
								prp.Value = New Point3d(CDbl(strLst(0)), CDbl(strLst(1)), CDbl(strLst(2)))
							Case 40 '-> double
								prp.Value = CDbl(PrpDic(prp.PropertyName))
							Case Else
								prp.Value = System.Convert.ChangeType(PrpDic(prp.PropertyName), prp.Value.GetType())
						End Select
					End If
				End If
			Next
		End If
	End Sub
	''' <summary>
	''' Erases attributes
	''' </summary>
	''' <param name="BlkRef">The BlockReference</param>
	<System.Runtime.CompilerServices.Extension()> _
	Public Sub StripAttributes(ByVal BlkRef As BlockReference)
		For Each objId As ObjectId In BlkRef.AttributeCollection
			Dim att As AttributeReference = objId.GetObject(OpenMode.ForWrite)
			att.Erase()
		Next
	End Sub
	''' <summary>
	''' Explode the block reference creating polylines.
	''' </summary>
	''' <param name="BlkRef">The block reference</param>
	''' <param name="PrcAtt">TRue if you want to process attributes</param>
	''' <returns>The list of polylines</returns>
	<System.Runtime.CompilerServices.Extension()> _
	Public Function ToPolylines(ByVal BlkRef As BlockReference, Optional ByVal PrcAtt As Boolean = True) As List(Of Polyline)
		Dim AppLst As New List(Of Polyline)
		'--> layer of block
		Dim DB As Database = BlkRef.Database
		'-> the layer table of the drawing
		Dim LayTbl As LayerTable = DB.LayerTableId.GetObject(OpenMode.ForRead)
		' Passing True erases the original reference, so it is gone after this call.
		Dim GenObjs As List(Of Entity) = BlkRef.ExplodedObjects(True)
		For Each obj As Entity In GenObjs
			If TypeOf obj Is DBText Then
				If PrcAtt Then
					Dim lstPls As List(Of Polyline) = SupExtText.ToPolylines(SupExtText.ToMtext(CType(obj, DBText)))
					AppLst.AddRange(lstPls.ToArray)
				End If
			ElseIf TypeOf obj Is MText Then
				If PrcAtt Then
					Dim lstPls As List(Of Polyline) = SupExtText.ToPolylines(CType(obj, MText))
					AppLst.AddRange(lstPls.ToArray)
				End If
			Else
				'--> the entity points
				Dim pts As List(Of Point3d) = obj.Points(-1)
				' Entities with fewer than two points produce no polyline.
				If pts.Count > 1 Then
					Dim pl As New Polyline(pts.Count)
					pl.SetPropertiesFrom(obj)
					' 256 means ByLayer. A layer color given as an ACI index is copied onto the
					' polyline, while other layer colors stay ByLayer.
					If pl.ColorIndex = 256 Then
						'> layer
						Dim objLay As LayerTableRecord = LayTbl(pl.Layer).GetObject(OpenMode.ForRead)
						If objLay.Color.ColorMethod = Autodesk.AutoCAD.Colors.ColorMethod.ByAci Then
							pl.ColorIndex = objLay.Color.ColorIndex
						End If
					End If
					For cnt As Integer = 0 To pts.Count - 1
						' Z is dropped. Zero bulge and widths give straight segments.
						pl.AddVertexAt(cnt, pts(cnt).To2D, 0, 0, 0)
					Next
					AppLst.Add(pl)
				End If
			End If
		Next
		' Only the new polylines are returned, so all exploded entities, texts included, are
		' disposed here.
		For Each obj As Entity In GenObjs
			obj.Dispose()
		Next
		Return AppLst
	End Function
End Module
