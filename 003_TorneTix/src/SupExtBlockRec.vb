' Builds entities of many kinds, appends them to a given BlockTableRecord, and inspects, moves,
' scales, renders and exports the contents of such records. Most Add functions follow one pattern:
' create the entity, call SetDatabaseDefaults, set its geometry, AppendEntity it to the record,
' then register it with the top transaction of ActDbs. A caller must therefore already have a
' transaction running and the record open for write. AddStrings decodes comma-separated records
' into the same kinds of entities. The boundary routines read the record's extents through Extents
' before translating or re-basing its contents. Two private helpers supply the planar angle and
' polar-offset math for the world-file image overload.
#Region " Imports "
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports DotNetSupp
Imports Autodesk.AutoCAD.EditorInput
#End Region
''' <summary>
''' Functions are module-level, and those marked Extension can also be called as methods on a
''' BlockTableRecord.
''' </summary>
Public Module SupExtBlockRec
#Region " Add Objects to BlockTableRecords "

#Region " Add "
	''' <summary>
	''' Angles are radians in the plane of the Z-axis normal, and the arc runs counter-clockwise
	''' from BegAng to EndAng, so BegAng 0 and EndAng π/2 give the upper-right quarter circle.
	''' </summary>
	Public Function AddArc(ByVal SpcRec As BlockTableRecord, ByVal CenPnt As Point3d, ByVal RadVal As Double, ByVal BegAng As Double, ByVal EndAng As Double) As Arc
		' TopTransaction is Nothing when no transaction is running, so the caller must start one
		' before calling any function that reads it.
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Dim Sol As New Arc
		Sol.SetDatabaseDefaults()
		Sol.Center = CenPnt
		Sol.Radius = RadVal
		Sol.StartAngle = BegAng
		Sol.EndAngle = EndAng
		Sol.Normal = Vector3d.ZAxis
		SpcRec.AppendEntity(Sol)
		' Appending to the record before AddNewlyCreatedDBObject is the order the transaction
		' needs, and each Add function here follows it.
		Tr.AddNewlyCreatedDBObject(Sol, True)
		Return Sol
	End Function

	''' <summary>
	''' Converts a geometry-library CircularArc3d into a database Arc. CircularArc3d measures its
	''' angles from its own ReferenceVector, while Arc measures them from the X axis of its plane,
	''' so the reference vector's angle is added to both ends.
	''' </summary>
	Public Function AddArc(ByVal SpcRec As BlockTableRecord, ByVal CirArc As CircularArc3d) As Arc
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		' Example: a reference vector along +Y on an XY plane gives UseAng π/2, so a CircularArc3d
		' from 0 to π/2 becomes an Arc from π/2 to π.
		Dim UseAng As Double = CirArc.ReferenceVector.AngleOnPlane(New Plane(CirArc.Center, CirArc.Normal))
		Dim Arc As New Arc(CirArc.Center, CirArc.Normal, CirArc.Radius, CirArc.StartAngle + UseAng, CirArc.EndAngle + UseAng)
		' When SupExtVector3d.IsInverted reports the normal, the arc is rebuilt on a +Z normal.
		' Seen from the opposite side the sweep direction reverses, so the old end point becomes
		' the new start: StartAngle comes from the end point and EndAngle from the start point,
		' each as the 2D angle from the center.
		If SupExtVector3d.IsInverted(Arc.Normal) Then
			' The center and both end points are captured before Normal changes, because changing
			' Normal re-interprets the angles and would move StartPoint and EndPoint.
			Dim CenPnt As Point3d = Arc.Center
			Dim Pt1 As Point3d = Arc.StartPoint
			Dim Pt2 As Point3d = Arc.EndPoint
			Arc.Normal = New Vector3d(0, 0, 1)
			Arc.StartAngle = SupExtPoint3d.To2D(CenPnt).GetVectorTo(SupExtPoint3d.To2D(Pt2)).Angle
			Arc.EndAngle = SupExtPoint3d.To2D(CenPnt).GetVectorTo(SupExtPoint3d.To2D(Pt1)).Angle
		End If
		Arc.SetDatabaseDefaults()
		SpcRec.AppendEntity(Arc)
		Tr.AddNewlyCreatedDBObject(Arc, True)
		Return Arc
	End Function

	''' <summary>
	''' Returns only the ObjectId, unlike AddArc, which returns the entity.
	''' </summary>
	Public Function AddCircle(ByVal SpcRec As BlockTableRecord, ByVal CenPnt As Point3d, ByVal RadVal As Double) As ObjectId
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Dim Sol As New Circle
		Sol.SetDatabaseDefaults()
		Sol.Center = CenPnt
		Sol.Radius = RadVal
		Sol.Normal = New Vector3d(0, 0, 1)
		SpcRec.AppendEntity(Sol)
		Tr.AddNewlyCreatedDBObject(Sol, True)
		Return Sol.ObjectId
	End Function

	''' <summary>
	''' Makes an aligned dimension between two points. DimLinePoint is placed on BegPnt, so the
	''' dimension line lies on the measured points with no offset, and the text starts at their
	''' midpoint. A ConStr that fails GenStrings.IsValid leaves the measured value as the text.
	''' </summary>
	Public Function AddDimAli(ByVal SpcRec As BlockTableRecord, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, Optional ByVal ConStr As String = "") As AlignedDimension
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Dim Dim1 As New AlignedDimension
		Dim1.SetDatabaseDefaults()
		Dim1.XLine1Point = BegPnt
		Dim1.XLine2Point = EndPnt
		Dim1.DimLinePoint = BegPnt
		Dim1.TextPosition = SupExtPoint3d.HalfWayTo(BegPnt, EndPnt)
		If GenStrings.IsValid(ConStr) Then Dim1.DimensionText = ConStr
		SpcRec.AppendEntity(Dim1)
		Tr.AddNewlyCreatedDBObject(Dim1, True)
		' Dimscale is copied from the database after the entity is resident, overriding whatever
		' the dimension style set.
		Dim1.Dimscale = ActDbs.Dimscale
		Return Dim1
	End Function

	''' <summary>
	''' UsingXAxis False makes this a Y-datum ordinate: the value is measured along Y from Origin,
	''' which here equals the defining point, with the leader running to EndPnt. ConStr replaces the
	''' measured text.
	''' </summary>
	Public Function AddDimOrd(ByVal SpcRec As BlockTableRecord, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal ConStr As String) As OrdinateDimension
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Dim Odm As New OrdinateDimension
		Odm.SetDatabaseDefaults()
		Odm.UsingXAxis = False
		Odm.Origin = BegPnt
		Odm.DefiningPoint = BegPnt
		Odm.LeaderEndPoint = EndPnt
		Odm.DimensionText = ConStr
		SpcRec.AppendEntity(Odm)
		Tr.AddNewlyCreatedDBObject(Odm, True)
		Odm.Dimscale = ActDbs.Dimscale
		Return Odm
	End Function

	''' <summary>
	''' MajAxi gives both the direction and the half-length of the major axis, and AspRat is minor
	''' over major, so a MajAxi of (4,0,0) with AspRat 0.5 gives semi-axes 4 and 2.
	''' </summary>
	Public Function AddEllipse(ByVal SpcRec As BlockTableRecord, ByVal CenPnt As Point3d, ByVal MajAxi As Vector3d, ByVal AspRat As Double) As Ellipse
		Dim NorVec As New Vector3d(0, 0, 1)
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Dim Ell As New Ellipse(CenPnt, NorVec, MajAxi, AspRat, 0.0, 0.0)
		Ell.SetDatabaseDefaults()
		SpcRec.AppendEntity(Ell)
		Tr.AddNewlyCreatedDBObject(Ell, True)
		Return Ell
	End Function

	''' <summary>
	''' Vertices are set in index order 0 to 3; passing P4 equal to P3 gives a triangular face.
	''' </summary>
	Public Function AddFace(ByVal SpcRec As BlockTableRecord, ByVal P1 As Point3d, ByVal P2 As Point3d, ByVal P3 As Point3d, ByVal P4 As Point3d) As Face
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Dim Fac As New Face
		Fac.SetDatabaseDefaults()
		Fac.SetVertexAt(0, P1)
		Fac.SetVertexAt(1, P2)
		Fac.SetVertexAt(2, P3)
		Fac.SetVertexAt(3, P4)
		SpcRec.AppendEntity(Fac)
		Tr.AddNewlyCreatedDBObject(Fac, True)
		Return Fac
	End Function

	''' <summary>
	''' Hatches the area enclosed by one existing boundary entity. An erased SngOid yields
	''' ObjectId.Null and nothing is created.
	''' </summary>
	<System.Runtime.CompilerServices.Extension()>
	Public Function AddHatch(ByVal SpcRec As BlockTableRecord, ByVal SngOid As ObjectId, ByVal UsePat As String, ByVal UseScl As Double, Optional ByVal AssHat As Boolean = True) As ObjectId
		Dim HatOid As ObjectId = ObjectId.Null
		If Not SngOid.IsErased Then
			Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
			Dim Hat As New Hatch
			Hat.SetDatabaseDefaults()
			Hat.Normal = New Vector3d(0, 0, 1)
			' SetHatchPattern is called before and again after PatternScale is set, because a new
			' scale only takes effect when the pattern is set again. SOLID skips the scale, and a
			' UseScl of zero or less keeps the default.
			Hat.SetHatchPattern(HatchPatternType.PreDefined, UsePat)
			If UsePat <> "SOLID" Then
				If UseScl > 0 Then Hat.PatternScale = UseScl
			End If
			Hat.SetHatchPattern(HatchPatternType.PreDefined, UsePat)
			SpcRec.AppendEntity(Hat)
			' The hatch is made resident before Associative and AppendLoop, since associativity
			' links it to a boundary object in the same database.
			Tr.AddNewlyCreatedDBObject(Hat, True)
			Hat.Associative = AssHat
			Dim CirCol As New ObjectIdCollection(New ObjectId() {SngOid})
			Hat.AppendLoop(HatchLoopTypes.Default, CirCol)
			' EvaluateHatch(True) computes the fill from the loop now, so the hatch shows before
			' the transaction commits.
			Hat.EvaluateHatch(True)
			HatOid = Hat.ObjectId()
		End If
		Return HatOid
	End Function

	''' <summary>
	''' Builds a closed lightweight polyline through the X and Y of each point, with Z dropped, and
	''' uses it as the hatch boundary. With RetPln True the boundary is kept and the hatch is
	''' associative; with False the boundary is erased after evaluation.
	''' </summary>
	<System.Runtime.CompilerServices.Extension()>
	Public Function AddHatch(ByVal SpcRec As BlockTableRecord, ByVal PntLst As List(Of Point3d), ByVal UsePat As String, ByVal UseScl As Double, ByVal UseAng As Double, ByVal UseDbl As Boolean, Optional ByVal RetPln As Boolean = False) As Hatch
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Dim Bnd As New Polyline(PntLst.Count)
		Bnd.SetDatabaseDefaults()
		For I As Integer = 0 To PntLst.Count - 1
			Bnd.AddVertexAt(I, New Point2d(PntLst(I).X, PntLst(I).Y), 0, 0, 0)
		Next
		Bnd.Closed = True
		SpcRec.AppendEntity(Bnd)
		Tr.AddNewlyCreatedDBObject(Bnd, True)
		Dim Hat As New Hatch
		Hat.SetDatabaseDefaults()
		Hat.SetHatchPattern(HatchPatternType.PreDefined, UsePat)
		If UsePat <> "SOLID" Then
			' UseAng is in degrees and converted by GenDouble.ToRadians, so 45 becomes π/4. Zero
			' or negative angles, and any angle on SOLID, leave the pattern angle at its default.
			If UseAng > 0 Then Hat.PatternAngle = GenDouble.ToRadians(UseAng)
		End If
		Hat.PatternDouble = UseDbl
		If UsePat <> "SOLID" Then
			If UseScl > 0 Then Hat.PatternScale = UseScl
		End If
		' This second SetHatchPattern applies the angle, double flag and scale set above.
		Hat.SetHatchPattern(HatchPatternType.PreDefined, UsePat)
		SpcRec.AppendEntity(Hat)
		Tr.AddNewlyCreatedDBObject(Hat, True)
		Hat.Associative = RetPln
		Hat.AppendLoop(HatchLoopTypes.Default, SupExtObjectId.ToCollection(Bnd.ObjectId))
		' Any exception from EvaluateHatch is discarded and the hatch is still returned; the
		' boundary is erased afterward when RetPln is False.
		Try
			Hat.EvaluateHatch(True)
		Catch ex As Exception
		End Try
		If Not RetPln Then Bnd.Erase()
		Return Hat
	End Function

	''' <summary>
	''' The orientation vectors set the image size directly: UseWid along X and UseHgt along Y in
	''' drawing units, with the lower-left corner at InsPnt.
	''' </summary>
	Public Function AddImage(ByVal BlkRec As BlockTableRecord, ByVal ImgDef As RasterImageDef, ByVal InsPnt As Point3d, ByVal UseWid As Double, ByVal UseHgt As Double) As RasterImage
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Dim Img As New RasterImage
		Img.SetDatabaseDefaults(ActDbs)
		Img.ImageDefId = ImgDef.ObjectId
		Img.Orientation = New CoordinateSystem3d(InsPnt, New Vector3d(UseWid, 0, 0), New Vector3d(0, UseHgt, 0))
		BlkRec.AppendEntity(Img)
		Tr.AddNewlyCreatedDBObject(Img, True)
		' AssociateRasterDef is called only after the image is resident in the database.
		Img.AssociateRasterDef(ImgDef)
		Return Img
	End Function

	''' <summary>
	''' Sizes the image first at one drawing unit per pixel using ImgDef.Size, then scales it about
	''' InsPnt by SclFac / Scale.X so the resulting X scale equals SclFac. For example, a current
	''' Scale.X of 2 with SclFac 1 applies a factor of 0.5.
	''' </summary>
	Public Function AddImage(ByVal BlkRec As BlockTableRecord, ByVal ImgDef As RasterImageDef, ByVal InsPnt As Point3d, ByVal SclFac As Double) As RasterImage
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Dim Img As New RasterImage
		Img.SetDatabaseDefaults(ActDbs)
		Img.ImageDefId = ImgDef.ObjectId
		Img.Orientation = New CoordinateSystem3d(InsPnt, New Vector3d(ImgDef.Size.X, 0, 0), New Vector3d(0, ImgDef.Size.Y, 0))
		BlkRec.AppendEntity(Img)
		Tr.AddNewlyCreatedDBObject(Img, True)
		Img.AssociateRasterDef(ImgDef)
		Img.TransformBy(Matrix3d.Scaling(SclFac / Img.Scale.X, InsPnt))
		Return Img
	End Function

	''' <summary>
	''' Positions an image from six numbers in WldLst, read by position: the X and Y terms of the
	''' image's X direction (0 and 1), the two terms of its Y direction (2 and 3), and an upper-left
	''' X and Y (4 and 5). WldLst must hold at least six entries.
	''' </summary>
	Public Function AddImage(ByVal BlkRec As BlockTableRecord, ByVal ImgDef As RasterImageDef, ByVal WldLst As List(Of Double)) As RasterImage
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Dim ScaX As Double = WldLst(0)
		Dim ScaY As Double = WldLst(1)
		Dim SkePs As Double = WldLst(2)
		Dim SkeRs As Double = WldLst(3)
		Dim UpLfX As Double = WldLst(4)
		Dim UpLfY As Double = WldLst(5)
		Dim Img As New RasterImage
		Img.ImageDefId = ImgDef.ObjectId
		' Both Y-direction terms are negated, and zero stays zero: -0.5 becomes 0.5 and 0.25
		' becomes -0.25.
		If SkePs > 0 Then SkePs = -SkePs Else SkePs = Math.Abs(SkePs)
		If SkeRs > 0 Then SkeRs = -SkeRs Else SkeRs = Math.Abs(SkeRs)
		Dim UpLfP As New Point3d(UpLfX, UpLfY, 0)
		' Each per-pixel term is multiplied by the pixel count. A 200 by 100 pixel image with
		' values 0.5, 0, 0, -0.5 gets an X vector of (100,0,0) and, after the sign flip, a Y
		' vector of (0,50,0).
		Dim ImgXvc As New Vector3d(ScaX * ImgDef.Size.X, ScaY * ImgDef.Size.X, 0)
		Dim ImgYvc As New Vector3d(SkePs * ImgDef.Size.Y, SkeRs * ImgDef.Size.Y, 0)
		' This first orientation is only a step toward the corners from SupExtRasterRef.Corners,
		' from which the final insertion point is derived.
		Img.Orientation = New CoordinateSystem3d(UpLfP, ImgXvc, ImgYvc)
		Dim ImgPnts As List(Of Point3d) = SupExtRasterRef.Corners(Img)
		Dim InsPnt As New Point3d
		' Starting at corner 1, the point moves further in the direction from corner 2 to corner 1
		' by half the length of the (index 0, index 1) vector. It then moves in the direction from
		' corner 1 to corner 0 by twice that side's length minus half the length of the flipped
		' (index 3, index 2) vector. With 0.5, 0, 0, -0.5 both half-lengths are 0.25.
		Dim BotRig As Double = AngleFromX(ImgPnts(2), ImgPnts(1))
		Dim Width As Double = New Vector2d(ScaX, ScaY).Length * 0.5
		InsPnt = PntPolarX(ImgPnts(1), BotRig, Width)
		Dim LefSid As New LineSegment3d(ImgPnts(1), ImgPnts(0))
		Dim LefAng As Double = AngleFromX(ImgPnts(1), ImgPnts(0))
		Dim Height As Double = New Vector2d(SkeRs, SkePs).Length * 0.5
		InsPnt = PntPolarX(InsPnt, LefAng, LefSid.Length * 2 - Height)
		' The final orientation keeps the same X and Y vectors and only replaces the origin.
		Img.Orientation = New CoordinateSystem3d(InsPnt, ImgXvc, ImgYvc)
		BlkRec.AppendEntity(Img)
		Tr.AddNewlyCreatedDBObject(Img, True)
		Img.AssociateRasterDef(ImgDef)
		Return Img
	End Function

	''' <summary>
	''' Inserts InsRec at InsPnt with a uniform scale and RotAng in radians. ColorIndex 0 makes the
	''' reference ByBlock.
	''' </summary>
	Public Function AddInsert(ByVal SpcRec As BlockTableRecord, ByVal InsRec As BlockTableRecord, ByVal InsPnt As Point3d, ByVal SclFac As Double, ByVal RotAng As Double, Optional ByVal AttDic As Dictionary(Of String, String) = Nothing) As BlockReference
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Dim BlkRef As New BlockReference(InsPnt, InsRec.ObjectId)
		BlkRef.SetDatabaseDefaults()
		BlkRef.Rotation = RotAng
		BlkRef.ColorIndex = 0
		BlkRef.ScaleFactors = New Scale3d(SclFac, SclFac, SclFac)
		BlkRef.Normal = Vector3d.ZAxis
		SpcRec.AppendEntity(BlkRef)
		Tr.AddNewlyCreatedDBObject(BlkRef, True)
		' An attribute reference is created for each AttributeDefinition in the definition and
		' placed through BlkRef.BlockTransform, so it follows the insert's position, scale and
		' rotation.
		If InsRec.HasAttributeDefinitions Then
			For Each ObjOid As ObjectId In InsRec
				Dim DbO As Entity = Tr.GetObject(ObjOid, OpenMode.ForWrite)
				If TypeOf DbO Is AttributeDefinition Then
					Dim AttDef As AttributeDefinition = DirectCast(DbO, AttributeDefinition)
					Dim AttRef As New AttributeReference
					AttRef.SetDatabaseDefaults(ActDbs)
					AttRef.SetAttributeFromBlock(AttDef, BlkRef.BlockTransform)
					' AttDic is matched by the tag in upper case, so its keys must be upper case:
					' key TITLE fills a definition tagged Title. A missing key or a Nothing value
					' keeps the definition's default text.
					If AttDic IsNot Nothing Then
						If AttDic.ContainsKey(AttRef.Tag.ToUpper) Then
							If AttDic(AttRef.Tag.ToUpper) IsNot Nothing Then AttRef.TextString = AttDic(AttRef.Tag.ToUpper)
						End If
					End If
					' Each reference is appended to the block reference before being registered
					' with the transaction, the same order used for entities in a record.
					BlkRef.AttributeCollection.AppendAttribute(AttRef)
					Tr.AddNewlyCreatedDBObject(AttRef, True)
					SupExtAttributeRef.FieldUpdate(AttRef, BlkRef.ObjectId)
				End If
			Next
		End If
		Return BlkRef
	End Function

	''' <summary>
	''' Draws a two-vertex leader with an arrowhead and no annotation. The ObjectId is read inside
	''' the Using block so the caller still has it after the wrapper is disposed.
	''' </summary>
	Public Function AddLeader(ByVal SpcRec As BlockTableRecord, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As ObjectId
		Dim PolOid As ObjectId = ObjectId.Null
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Using LeaEnt = New Leader
			LeaEnt.SetDatabaseDefaults()
			LeaEnt.Dimscale = ActDbs.Dimscale
			LeaEnt.AppendVertex(BegPnt)
			LeaEnt.AppendVertex(EndPnt)
			LeaEnt.HasArrowHead = True
			SpcRec.AppendEntity(LeaEnt)
			Tr.AddNewlyCreatedDBObject(LeaEnt, True)
			PolOid = LeaEnt.ObjectId()
		End Using
		Return PolOid
	End Function

	''' <summary>
	''' Creates the MText first so its ObjectId exists when the leader is built, then attaches it as
	''' the leader's annotation.
	''' </summary>
	Public Function AddLeader(ByVal SpcRec As BlockTableRecord, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal ConStr As String) As ObjectId
		Dim PolOid As ObjectId = ObjectId.Null
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Dim MtxOid As ObjectId = ObjectId.Null
		Using MtxEnt As New MText
			MtxEnt.SetDatabaseDefaults()
			' The text goes on the side the leader points to. When EndPnt lies right of BegPnt the
			' text attaches by its middle-left, otherwise by its middle-right. In both cases its
			' location is derived from EndPnt through SupExtMath.PntPolar using half the text
			' height.
			If EndPnt.X > BegPnt.X Then
				MtxEnt.Attachment = AttachmentPoint.MiddleLeft
				MtxEnt.Location = SupExtMath.PntPolar(EndPnt, 0, MtxEnt.TextHeight * 0.5, Double.MinValue)
			Else
				MtxEnt.Attachment = AttachmentPoint.MiddleRight
				MtxEnt.Location = SupExtMath.PntPolar(EndPnt, Math.PI * 0.5, MtxEnt.TextHeight * 0.5, Double.MinValue)
			End If
			SupExtText.SetContents(MtxEnt, ConStr)
			' Width 0 lets the text run without wrapping.
			MtxEnt.Width = 0
			SpcRec.AppendEntity(MtxEnt)
			Tr.AddNewlyCreatedDBObject(MtxEnt, True)
			MtxOid = MtxEnt.ObjectId
		End Using
		Using LeaEnt = New Leader
			LeaEnt.SetDatabaseDefaults()
			LeaEnt.Dimscale = ActDbs.Dimscale
			LeaEnt.AppendVertex(BegPnt)
			LeaEnt.AppendVertex(EndPnt)
			LeaEnt.HasArrowHead = True
			SpcRec.AppendEntity(LeaEnt)
			Tr.AddNewlyCreatedDBObject(LeaEnt, True)
			' Annotation is set after both objects are resident, and EvaluateLeader then
			' recomputes the leader geometry against the attached text.
			LeaEnt.Annotation = MtxOid
			LeaEnt.EvaluateLeader()
			PolOid = LeaEnt.ObjectId()
		End Using
		Return PolOid
	End Function

	''' <summary>
	''' Convenience form for a line in the XY plane at Z = 0.
	''' </summary>
	<System.Runtime.CompilerServices.Extension()>
	Public Function AddLine(ByVal SpcRec As BlockTableRecord, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As ObjectId
		Return AddLine(SpcRec, New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))
	End Function

	<System.Runtime.CompilerServices.Extension()>
	Public Function AddLine(ByVal SpcRec As BlockTableRecord, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As ObjectId
		Dim PolOid As ObjectId = ObjectId.Null
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Using LinEnt = New Line(BegPnt, EndPnt)
			LinEnt.SetDatabaseDefaults()
			SpcRec.AppendEntity(LinEnt)
			Tr.AddNewlyCreatedDBObject(LinEnt, True)
			PolOid = LinEnt.ObjectId()
		End Using
		Return PolOid
	End Function

	''' <summary>
	''' Content starting with {\rtf1 is treated as RTF and passed to SetContentsRtf; anything else
	''' goes through SupExtText.SetContents. ConStr must not be Nothing, since StartsWith is called
	''' on it directly.
	''' </summary>
	Public Function AddMtext(ByVal SpcRec As BlockTableRecord, ByVal InsPnt As Point3d, ByVal ConStr As String) As MText
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Dim Mtx As New MText
		Mtx.SetDatabaseDefaults()
		Mtx.Location = InsPnt
		If ConStr.StartsWith("{\rtf1") Then
			Mtx.SetContentsRtf(ConStr)
		Else
			SupExtText.SetContents(Mtx, ConStr)
		End If
		SpcRec.AppendEntity(Mtx)
		Tr.AddNewlyCreatedDBObject(Mtx, True)
		Return Mtx
	End Function

	''' <summary>
	''' RotAng is in radians, and AttPnt picks which point of the text box sits on InsPnt; only the
	''' ObjectId is returned.
	''' </summary>
	Public Function AddMtext(ByVal SpcRec As BlockTableRecord, ByVal InsPnt As Point3d, ByVal RotAng As Double, ByVal AttPnt As AttachmentPoint, ByVal ConStr As String) As ObjectId
		Dim MtxOid As ObjectId = ObjectId.Null
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Using MtxEnt = New MText
			MtxEnt.SetDatabaseDefaults()
			MtxEnt.Location = InsPnt
			MtxEnt.Rotation = RotAng
			MtxEnt.Attachment = AttPnt
			SupExtText.SetContents(MtxEnt, ConStr)
			SpcRec.AppendEntity(MtxEnt)
			Tr.AddNewlyCreatedDBObject(MtxEnt, True)
			MtxOid = MtxEnt.ObjectId()
		End Using
		Return MtxOid
	End Function

	''' <summary>
	''' Builds a one-leader multileader from BegPnt to EndPnt, scaled about BegPnt by the
	''' MLEADERSCALE system variable before any leader lines are added.
	''' </summary>
	Public Function AddMleader(ByVal SpcRec As BlockTableRecord, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal ConStr As String) As ObjectId
		Dim MldOid As ObjectId = ObjectId.Null
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Dim MldEnt As New MLeader
		MldEnt.SetDatabaseDefaults()
		Dim V As Double = Core.Application.GetSystemVariable("MLEADERSCALE")
		MldEnt.TransformBy(Matrix3d.Scaling(V, BegPnt))
		Dim NdxInt As Integer = MldEnt.AddLeader()
		Dim LinInt As Integer = MldEnt.AddLeaderLine(NdxInt)
		Dim DogLeg As Double = MldEnt.DoglegLength + MldEnt.LandingGap
		' The dogleg points +X when EndPnt is right of BegPnt and -X otherwise, and the text
		' attachment is set for a left or right leader to match.
		If BegPnt.X < EndPnt.X Then
			MldEnt.SetDogleg(NdxInt, Vector3d.XAxis)
			MldEnt.SetTextAttachmentType(TextAttachmentType.AttachmentMiddle, LeaderDirectionType.LeftLeader)
		Else
			MldEnt.SetDogleg(NdxInt, Vector3d.XAxis.MultiplyBy(-1))
			MldEnt.SetTextAttachmentType(TextAttachmentType.AttachmentMiddle, LeaderDirectionType.RightLeader)
		End If
		MldEnt.AddFirstVertex(LinInt, BegPnt)
		MldEnt.AddLastVertex(LinInt, EndPnt)
		' MText content is set only when ConStr passes GenStrings.IsValid.
		If GenStrings.IsValid(ConStr) Then
			MldEnt.ContentType = ContentType.MTextContent
			Dim MtxEnt As New MText
			MtxEnt.SetDatabaseDefaults()
			SupExtText.SetContents(MtxEnt, ConStr)
			MldEnt.MText = MtxEnt
			MtxEnt.Dispose()
		End If
		SpcRec.AppendEntity(MldEnt)
		Tr.AddNewlyCreatedDBObject(MldEnt, True)
		MldOid = MldEnt.ObjectId()
		Return MldOid
	End Function

	''' <summary>
	''' A last point equal to the first closes the multiline and is removed from the caller's list,
	''' which is modified in place. For example, five points with the fifth equal to the first give
	''' four vertices and IsClosed True. Style, scale and justification come from the database's
	''' current multiline settings.
	''' </summary>
	Public Function AddMline(ByVal SpcRec As BlockTableRecord, ByVal PntLst As List(Of Point3d)) As Mline
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Dim Clo As Boolean = False
		If PntLst(0).Equals(PntLst(PntLst.Count - 1)) Then
			PntLst.RemoveAt(PntLst.Count - 1)
			Clo = True
		End If
		Dim Mln As New Mline()
		Mln.SetDatabaseDefaults()
		Mln.Style = ActDbs.CmlstyleID
		Mln.Scale = ActDbs.Cmlscale
		Mln.Normal = Vector3d.ZAxis
		Mln.Justification = ActDbs.Cmljust
		For I As Integer = 0 To PntLst.Count - 1
			Mln.AppendSegment(PntLst(I))
		Next
		Mln.IsClosed = Clo
		SpcRec.AppendEntity(Mln)
		Tr.AddNewlyCreatedDBObject(Mln, True)
		Return Mln
	End Function

	''' <summary>
	''' Registers the point with ActTrn rather than the top transaction used by the other Add
	''' functions.
	''' </summary>
	<System.Runtime.CompilerServices.Extension()>
	Public Function AddPoint(ByVal SpcRec As BlockTableRecord, ByVal InsPnt As Point3d) As ObjectId
		Dim NorVec As New Vector3d(0, 0, 1)
		Dim Dbp As New DBPoint(InsPnt)
		Dbp.SetDatabaseDefaults()
		SpcRec.AppendEntity(Dbp)
		ActTrn.AddNewlyCreatedDBObject(Dbp, True)
		Return Dbp.ObjectId
	End Function

	''' <summary>
	''' Equal Z at both ends gives a lightweight polyline at that elevation with an optional
	''' constant width. Different Z values need a Polyline3d, which has no width. Z is compared with
	''' exact equality, so 1.0 and 1.0000001 take the 3D branch.
	''' </summary>
	Public Function AddPolyline(ByVal SpcRec As BlockTableRecord, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, Optional ByVal PlnWid As Double = 0) As Entity
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		If BegPnt.Z.Equals(EndPnt.Z) Then
			Dim PolObj As New Polyline(2)
			PolObj.SetDatabaseDefaults()
			PolObj.AddVertexAt(0, SupExtPoint3d.To2D(BegPnt), 0, 0, 0)
			PolObj.AddVertexAt(1, SupExtPoint3d.To2D(EndPnt), 0, 0, 0)
			PolObj.ConstantWidth = PlnWid
			PolObj.Elevation = BegPnt.Z
			' Plinegen True generates the linetype pattern continuously across vertices instead of
			' restarting it at each one.
			PolObj.Plinegen = True
			SpcRec.AppendEntity(PolObj)
			Tr.AddNewlyCreatedDBObject(PolObj, True)
			Return PolObj
		Else
			Dim LinLst As New List(Of Point3d)
			LinLst.Add(BegPnt)
			LinLst.Add(EndPnt)
			Dim PlnObj As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(LinLst), False)
			PlnObj.SetDatabaseDefaults()
			SpcRec.AppendEntity(PlnObj)
			Tr.AddNewlyCreatedDBObject(PlnObj, True)
			Return PlnObj
		End If
	End Function

	''' <summary>
	''' Chooses a lightweight polyline when SupExtPoint3d.IsFlat accepts the points, otherwise a 3D
	''' polyline that ignores bulges. The closing rule is the same as in AddMline and also shortens
	''' the caller's list.
	''' </summary>
	Public Function AddPolylineX(ByVal SpcRec As BlockTableRecord, ByVal PntLst As List(Of Point3d), Optional ByVal BulLst As List(Of Double) = Nothing) As Entity
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Dim Clo As Boolean = False
		If PntLst(0).Equals(PntLst(PntLst.Count - 1)) Then
			PntLst.RemoveAt(PntLst.Count - 1)
			Clo = True
		End If
		If SupExtPoint3d.IsFlat(PntLst, -1) Then
			' A missing or empty bulge list is filled with one zero per vertex by
			' GenDouble.SetValues. A non-empty list must have at least as many entries as there
			' are vertices after the closing point is removed; 5 points with the last repeating
			' the first need 4 bulges.
			If BulLst Is Nothing Then
				GenDouble.SetValues(BulLst, PntLst.Count, 0)
			ElseIf BulLst.Count = 0 Then
				GenDouble.SetValues(BulLst, PntLst.Count, 0)
			End If
			Dim PolObj As New Polyline(PntLst.Count)
			PolObj.SetDatabaseDefaults()
			For I As Integer = 0 To PntLst.Count - 1
				PolObj.AddVertexAt(I, SupExtPoint3d.To2D(PntLst(I)), BulLst(I), 0, 0)
			Next
			PolObj.Closed = Clo
			' Elevation is taken from the first point only.
			PolObj.Elevation = PntLst(0).Z
			PolObj.Plinegen = True
			SpcRec.AppendEntity(PolObj)
			Tr.AddNewlyCreatedDBObject(PolObj, True)
			Return PolObj
		Else
			Dim PlnObj As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PntLst), Clo)
			PlnObj.SetDatabaseDefaults()
			SpcRec.AppendEntity(PlnObj)
			Tr.AddNewlyCreatedDBObject(PlnObj, True)
			Return PlnObj
		End If
	End Function

	''' <summary>
	''' Always builds a simple 3D polyline, with the same duplicate-end closing rule.
	''' </summary>
	Public Function Add3dPolyline(ByVal SpcRec As BlockTableRecord, ByVal PntLst As List(Of Point3d)) As Polyline3d
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Dim Clo As Boolean = False
		If PntLst(0).Equals(PntLst(PntLst.Count - 1)) Then
			PntLst.RemoveAt(PntLst.Count - 1)
			Clo = True
		End If
		Dim Pln As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PntLst), Clo)
		Pln.SetDatabaseDefaults()
		SpcRec.AppendEntity(Pln)
		Tr.AddNewlyCreatedDBObject(Pln, True)
		Return Pln
	End Function

	''' <summary>
	''' Lightweight-only variant: it returns Nothing for fewer than two points and does not check
	''' flatness, so each vertex keeps only its X and Y, and the first point's Z becomes the
	''' elevation.
	''' </summary>
	Public Function AddLwPolyline(ByVal SpcRec As BlockTableRecord, ByVal PntLst As List(Of Point3d), Optional ByVal BulLst As List(Of Double) = Nothing) As Polyline
		If PntLst.Count > 1 Then
			Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
			Dim Clo As Boolean = False
			If PntLst(0).Equals(PntLst(PntLst.Count - 1)) Then
				PntLst.RemoveAt(PntLst.Count - 1)
				Clo = True
			End If
			If BulLst Is Nothing Then
				GenDouble.SetValues(BulLst, PntLst.Count, 0)
			ElseIf BulLst.Count = 0 Then
				GenDouble.SetValues(BulLst, PntLst.Count, 0)
			End If
			Dim PolObj As New Polyline(PntLst.Count)
			PolObj.SetDatabaseDefaults()
			For I As Integer = 0 To PntLst.Count - 1
				PolObj.AddVertexAt(I, SupExtPoint3d.To2D(PntLst(I)), BulLst(I), 0, 0)
			Next
			PolObj.Closed = Clo
			PolObj.Elevation = PntLst(0).Z
			PolObj.Plinegen = True
			SpcRec.AppendEntity(PolObj)
			Tr.AddNewlyCreatedDBObject(PolObj, True)
			Return PolObj
		End If
		Return Nothing
	End Function

	''' <summary>
	''' Builds regions from the curves in OidLst and unites them into one. The curves must form at
	''' least one closed loop, since the first region is taken without a count check. Objects are
	''' opened through ObjectId.GetObject, so a transaction must be active.
	''' </summary>
	Public Function AddRegion(ByRef SpcRec As BlockTableRecord, ByVal OidLst As List(Of ObjectId)) As Region
		Dim DbO As DBObjectCollection = New DBObjectCollection()
		For Each CurOid As ObjectId In OidLst
			Dim CurEnt As Entity = CurOid.GetObject(OpenMode.ForRead)
			DbO.Add(CurEnt)
		Next
		Dim Reg As DBObjectCollection = Region.CreateFromCurves(DbO)
		Dim TarReg As Region = Reg(0)
		TarReg.SetDatabaseDefaults()            ' Update to the latest AutoCAD database standards for new entities.
		' Each extra region is united into the first and then disposed; only the first is added to
		' the database.
		For I As Integer = 1 To Reg.Count - 1
			TarReg.BooleanOperation(BooleanOperationType.BoolUnite, Reg(I))
			Reg(I).Dispose()
		Next
		SpcRec.AppendEntity(TarReg)
		ActTrn.AddNewlyCreatedDBObject(TarReg, True)
		Return TarReg
	End Function

	''' <summary>
	''' Unites the outer curves into one region and the inner curves into another, then subtracts
	''' the inner from the outer. A square outline with a circle inside gives a square region with a
	''' round hole. Both lists must form at least one closed loop.
	''' </summary>
	Public Function AddRegion(ByRef BlkRec As BlockTableRecord, ByVal OutLst As List(Of ObjectId), ByVal InnLst As List(Of ObjectId)) As Region
		Dim OutDbo As DBObjectCollection = New DBObjectCollection()
		For Each CurOid As ObjectId In OutLst
			Dim CurEnt As Entity = CurOid.GetObject(OpenMode.ForRead)
			OutDbo.Add(CurEnt)
		Next
		Dim InnDbo As DBObjectCollection = New DBObjectCollection()
		For Each CurOid As ObjectId In InnLst
			Dim CurEnt As Entity = CurOid.GetObject(OpenMode.ForRead)
			InnDbo.Add(CurEnt)
		Next
		Dim OutReg As DBObjectCollection = Region.CreateFromCurves(OutDbo)
		Dim InnReg As DBObjectCollection = Region.CreateFromCurves(InnDbo)
		Dim OutTar As Region = OutReg(0)
		Dim InnTar As Region = InnReg(0)
		OutTar.SetDatabaseDefaults()  ' Update to the latest AutoCAD database standards for new entities.
		InnTar.SetDatabaseDefaults()
		For I As Integer = 1 To OutReg.Count - 1
			OutTar.BooleanOperation(BooleanOperationType.BoolUnite, OutReg(I))
			OutReg(I).Dispose()
		Next
		For I As Integer = 1 To InnReg.Count - 1
			InnTar.BooleanOperation(BooleanOperationType.BoolUnite, InnReg(I))
			InnReg(I).Dispose()
		Next
		OutTar.BooleanOperation(BooleanOperationType.BoolSubtract, InnTar)
		BlkRec.AppendEntity(OutTar)
		ActTrn.AddNewlyCreatedDBObject(OutTar, True)
		Return OutTar
	End Function

	''' <summary>
	''' Solid takes its corners in a zigzag order in which the third and fourth are swapped relative
	''' to the outline, so the list is expected in outline order and passed as 0, 1, 3, 2. The
	''' square (0,0),(1,0),(1,1),(0,1) becomes corners (0,0),(1,0),(0,1),(1,1). Three points get the
	''' first appended, which makes a triangle and extends the caller's list.
	''' </summary>
	Public Function AddSolid(ByVal SpcRec As BlockTableRecord, ByVal PntLst As List(Of Point3d)) As Solid
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		If PntLst.Count = 3 Then PntLst.Add(PntLst(0))
		Dim Obj As Solid = New Solid(PntLst(0), PntLst(1), PntLst(3), PntLst(2))
		Obj.SetDatabaseDefaults()
		SpcRec.AppendEntity(Obj)
		Tr.AddNewlyCreatedDBObject(Obj, True)
		Return Obj
	End Function

	''' <summary>
	''' A closed spline is fitted through the points with chord-length knots and degree 3; an open
	''' one uses order 4, which is also cubic. Tolerance 0.0 makes both pass through every point.
	''' </summary>
	Public Function AddSpline(ByVal SpcRec As BlockTableRecord, ByVal PntLst As List(Of Point3d)) As Spline
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		Dim Clo As Boolean = False
		If PntLst(0).Equals(PntLst(PntLst.Count - 1)) Then
			PntLst.RemoveAt(PntLst.Count - 1)
			Clo = True
		End If
		Dim Spl As Spline
		If Clo Then
			Spl = New Spline(SupExtPntCollection.ToCollection(PntLst), True, KnotParameterizationEnum.Chord, 3, 0.0)
		Else
			Spl = New Spline(SupExtPntCollection.ToCollection(PntLst), 4, 0.0)
		End If
		Spl.SetDatabaseDefaults()
		If Clo Then
			Dim S As NurbsData = Spl.NurbsData
		End If
		SpcRec.AppendEntity(Spl)
		Tr.AddNewlyCreatedDBObject(Spl, True)
		Return Spl
	End Function

	''' <summary>
	''' Decodes each string in DrwLst as comma-separated fields and draws one entity per recognised
	''' record. The first field is a code and, for all codes but WO, the second is a color index.
	''' Unknown codes are skipped, and the returned list holds the new ObjectIds in the order drawn.
	''' Numeric fields parsed with CDbl follow the current culture.
	''' </summary>
	Public Function AddStrings(ByVal SpcRec As BlockTableRecord, ByVal DrwLst As List(Of String)) As List(Of ObjectId)
		Dim OidLst As New List(Of ObjectId)
		Dim Tr As Transaction = ActDbs.TransactionManager.TopTransaction
		For Each SrcStr As String In DrwLst
			Dim StrLst As New List(Of String)(SrcStr.Split(","c))
			Select Case StrLst(0)
				Case "DO"
					' DO: a closed two-vertex polyline whose bulges of tan(45°) = 1 make each
					' segment a half circle. With fields 4 and 5 of 2 and 4, HgtVal is 1 and the
					' vertices sit 1.5 above and below the base point, giving a ring of centerline
					' radius 1.5 and width 1.
					Dim Tan As Double = Math.Tan(45 * Math.PI / 180.0)
					Dim BasPnt As New Point3d(CDbl(StrLst(2)), CDbl(StrLst(3)), 0)
					Dim HgtVal As Double = (CDbl(StrLst(5)) - CDbl(StrLst(4))) / 2.0
					Using PolObj As New Polyline(2)
						PolObj.SetDatabaseDefaults()
						PolObj.AddVertexAt(0, New Point2d(BasPnt.X, BasPnt.Y - (CDbl(StrLst(4)) - HgtVal * 0.5)), Tan, 0, 0)
						' Inserting at index 0 twice puts the upper vertex first.
						PolObj.AddVertexAt(0, New Point2d(BasPnt.X, BasPnt.Y + (CDbl(StrLst(4)) - HgtVal * 0.5)), Tan, 0, 0)
						PolObj.ConstantWidth = HgtVal
						PolObj.ColorIndex = GenStrings.ToInteger(StrLst(1))
						PolObj.Closed = True
						SpcRec.AppendEntity(PolObj)
						Tr.AddNewlyCreatedDBObject(PolObj, True)
						OidLst.Add(PolObj.ObjectId)
					End Using
				' LA: center in fields 2 and 3, radius in 4, and start and end angles in 5 and 6,
				' converted by GenMath.Azimuth2Math.
				Case "LA"
					Dim CenPnt As New Point3d(CDbl(StrLst(2)), CDbl(StrLst(3)), 0)
					Dim BegAng As Double = GenMath.Azimuth2Math(CDbl(StrLst(5)))
					Dim EndAng As Double = GenMath.Azimuth2Math(CDbl(StrLst(6)))
					Using O As New Arc(CenPnt, CDbl(StrLst(4)), BegAng, EndAng)
						O.SetDatabaseDefaults()
						O.ColorIndex = GenStrings.ToInteger(StrLst(1))
						SpcRec.AppendEntity(O)
						Tr.AddNewlyCreatedDBObject(O, True)
						OidLst.Add(O.ObjectId)
					End Using
				' LC: a circle with its center in fields 2 and 3 and its radius in 4.
				Case "LC"
					Dim Nv As New Vector3d(0, 0, 1)
					Dim Cp As New Point3d(CDbl(StrLst(2)), CDbl(StrLst(3)), 0)
					Dim Cr As Double = GenStrings.ToDouble(StrLst(4))
					Using CO As New Circle(Cp, Nv, Cr)
						CO.SetDatabaseDefaults()
						CO.ColorIndex = GenStrings.ToInteger(StrLst(1))
						SpcRec.AppendEntity(CO)
						Tr.AddNewlyCreatedDBObject(CO, True)
						OidLst.Add(CO.ObjectId)
					End Using
				' LL: exactly six fields make a Line; any more make a two-vertex polyline with its
				' constant width from field 6.
				Case "LL"
					Dim StrPnt As New Point3d(CDbl(StrLst(2)), CDbl(StrLst(3)), 0)
					Dim EndPnt As New Point3d(CDbl(StrLst(4)), CDbl(StrLst(5)), 0)
					If StrLst.Count = 6 Then
						Using LO As New Line(StrPnt, EndPnt)
							LO.SetDatabaseDefaults()
							LO.ColorIndex = GenStrings.ToInteger(StrLst(1))
							SpcRec.AppendEntity(LO)
							Tr.AddNewlyCreatedDBObject(LO, True)
							OidLst.Add(LO.ObjectId)
						End Using
					Else
						Using PolObj As New Polyline(2)
							PolObj.SetDatabaseDefaults()
							PolObj.AddVertexAt(0, SupExtPoint3d.To2D(StrPnt), 0, 0, 0)
							PolObj.AddVertexAt(1, SupExtPoint3d.To2D(EndPnt), 0, 0, 0)
							PolObj.ColorIndex = GenStrings.ToInteger(StrLst(1))
							PolObj.ConstantWidth = GenStrings.ToDouble(StrLst(6))
							SpcRec.AppendEntity(PolObj)
							Tr.AddNewlyCreatedDBObject(PolObj, True)
							OidLst.Add(PolObj.ObjectId)
						End Using
					End If
				' PL: field 2 is the constant width, field 3 the closed flag, and from field 4 on
				' come X and Y pairs. Each vertex is inserted at index 0, so the polyline's order
				' is the reverse of the string's: 0,0,5,0,5,5 gives vertices (5,5), (5,0), (0,0).
				' An odd number of coordinate fields leaves the last X without a Y, and indexing
				' fails.
				Case "PL"
					Dim PosInt As Integer = 4
					Using PolObj As New Polyline
						PolObj.SetDatabaseDefaults()
						For I As Integer = 4 To StrLst.Count - 1 Step 2
							PolObj.AddVertexAt(0, New Point2d(CDbl(StrLst(I + 0)), CDbl(StrLst(I + 1))), 0, 0, 0)
						Next
						PolObj.ColorIndex = GenStrings.ToInteger(StrLst(1))
						PolObj.ConstantWidth = GenStrings.ToDouble(StrLst(2))
						PolObj.Closed = GenStrings.ToBoolean(StrLst(3))
						SpcRec.AppendEntity(PolObj)
						Tr.AddNewlyCreatedDBObject(PolObj, True)
						OidLst.Add(PolObj.ObjectId)
					End Using
				' PO: a single point at fields 2 and 3.
				Case "PO"
					Dim CenPnt As New Point3d(CDbl(StrLst(2)), CDbl(StrLst(3)), 0)
					Using DbO As New DBPoint(CenPnt)
						DbO.SetDatabaseDefaults()
						DbO.ColorIndex = GenStrings.ToInteger(StrLst(1))
						SpcRec.AppendEntity(DbO)
						Tr.AddNewlyCreatedDBObject(DbO, True)
						OidLst.Add(DbO.ObjectId)
					End Using
				' SO: three or four corners; with only three, which is eight fields, the fourth
				' repeats the first. Unlike AddSolid, corners are passed in the order given, so
				' they must already be in Solid's zigzag order.
				Case "SO"
					Dim PntUno As New Point3d(CDbl(StrLst(2)), CDbl(StrLst(3)), 0)
					Dim PntDos As New Point3d(CDbl(StrLst(4)), CDbl(StrLst(5)), 0)
					Dim PntTre As New Point3d(CDbl(StrLst(6)), CDbl(StrLst(7)), 0)
					Dim PntCua As Point3d = PntUno
					If StrLst.Count = 10 Then PntCua = New Point3d(CDbl(StrLst(8)), CDbl(StrLst(9)), 0)
					Using DbO As New Solid(PntUno, PntDos, PntTre, PntCua)
						DbO.SetDatabaseDefaults()
						DbO.ColorIndex = GenStrings.ToInteger(StrLst(1))
						SpcRec.AppendEntity(DbO)
						Tr.AddNewlyCreatedDBObject(DbO, True)
						OidLst.Add(DbO.ObjectId)
					End Using
				' TA: an attribute definition at fields 2 and 3, with the tag in 4 and the height
				' in 5. Field 6 is a two-letter justification, a vertical letter (B, M, T) then a
				' horizontal one (L, C, R); MC is middle-center, and BL keeps the default.
				' Optional field 7 sets visibility and field 8 the multiline flag.
				Case "TA"
					Dim StrPnt As New Point3d(CDbl(StrLst(2)), CDbl(StrLst(3)), 0)
					Using DbO As New AttributeDefinition()
						DbO.SetDatabaseDefaults()
						DbO.ColorIndex = GenStrings.ToInteger(StrLst(1))
						DbO.Position = StrPnt
						DbO.Tag = StrLst(4)
						DbO.Height = GenStrings.ToDouble(StrLst(5))
						If StrLst(6) <> "BL" Then
							Select Case StrLst(6).Substring(0, 1)
								Case "B"
									DbO.VerticalMode = TextVerticalMode.TextBase
								Case "M"
									DbO.VerticalMode = TextVerticalMode.TextVerticalMid
								Case "T"
									DbO.VerticalMode = TextVerticalMode.TextTop
							End Select
							Select Case StrLst(6).Substring(1, 1)
								Case "L"
									DbO.HorizontalMode = TextHorizontalMode.TextLeft
								Case "C"
									DbO.HorizontalMode = TextHorizontalMode.TextCenter
								Case "R"
									DbO.HorizontalMode = TextHorizontalMode.TextRight
							End Select
							' Any justification other than left baseline positions the text by
							' AlignmentPoint, so it is set to the same point as Position.
							DbO.AlignmentPoint = StrPnt
						End If
						If StrLst.Count >= 8 Then DbO.Visible = GenStrings.ToBoolean(StrLst(7))
						If StrLst.Count >= 9 Then
							DbO.IsMTextAttributeDefinition = GenStrings.ToBoolean(StrLst(8))
							DbO.AlignmentPoint = StrPnt
						End If
						SpcRec.AppendEntity(DbO)
						Tr.AddNewlyCreatedDBObject(DbO, True)
						OidLst.Add(DbO.ObjectId)
					End Using
				' TL: MText with the attachment as a number in field 2, text height in 3, width in
				' 4, rotation in 5, location in 6 and 7, and contents in 8. Only field 8 is used
				' as contents, so any text after a further comma is not drawn.
				Case "TL"
					Using DbO As New MText()
						DbO.SetDatabaseDefaults()
						DbO.Location = New Point3d(CDbl(StrLst(6)), CDbl(StrLst(7)), 0)
						DbO.Rotation = GenStrings.ToDouble(StrLst(5))
						DbO.Attachment = GenStrings.ToDouble(StrLst(2))
						DbO.ColorIndex = GenStrings.ToInteger(StrLst(1))
						DbO.TextHeight = GenStrings.ToDouble(StrLst(3))
						DbO.Width = GenStrings.ToDouble(StrLst(4))
						SupExtText.SetContents(DbO, StrLst(8))
						SpcRec.AppendEntity(DbO)
						Tr.AddNewlyCreatedDBObject(DbO, True)
						OidLst.Add(DbO.ObjectId)
					End Using
				' WO: only the CI form is drawn, a wipeout polygon of points at the radius in
				' field 2, with the angle value stepping by field 3 from 0 to 360. A step of 90
				' gives five points at 0, 90, 180, 270 and 360. Nothing passed as the base point
				' is the default Point3d, (0,0,0).
				Case "WO"
					If StrLst(1) = "CI" Then
						Dim Rad As Double = CDbl(StrLst(2))
						Dim Int As Double = CDbl(StrLst(3))
						Dim Col As New Point2dCollection
						For Ang As Double = 0 To 360 Step Int
							Col.Add(SupExtPoint3d.To2D(SupExtMath.PntPolar(Nothing, Ang, Rad, Double.MinValue)))
						Next
						Using DbO As New Wipeout()
							DbO.SetDatabaseDefaults()
							DbO.SetFrom(Col, New Vector3d(0, 0, 1))
							SpcRec.AppendEntity(DbO)
							Tr.AddNewlyCreatedDBObject(DbO, True)
							OidLst.Add(DbO.ObjectId)
						End Using
					End If
				Case Else
			End Select
		Next
		Return OidLst
	End Function

#End Region
#End Region

#Region " Boundary "
	''' <summary>
	''' Translates every entity so the center of the record's extents lands on the origin; extents
	''' (2,2) to (6,4) have center (4,3) and give a shift of (-4,-3). Entities are opened for write,
	''' so a transaction must be active.
	''' </summary>
	Public Sub Center(ByRef BlkRec As BlockTableRecord)
		Dim Ext3d As Extents3d = SupExtBlockRec.Extents(BlkRec)
		Dim FinVec As Vector3d = SupExtExtents3d.Center(Ext3d).GetVectorTo(Point3d.Origin)
		For Each ObjOid As ObjectId In BlkRec
			Dim Enty As Entity = ObjOid.GetObject(OpenMode.ForWrite)
			Enty.TransformBy(Matrix3d.Displacement(FinVec))
		Next
	End Sub

	''' <summary>
	''' A corner or the center of an extents box, used by Corner and SetOrigin.
	''' </summary>
	Public Enum BoxPosition
		LowerLeft
		UpperLeft
		UpperRight
		LowerRight
		Center
	End Enum

	''' <summary>
	''' Moves the record's contents so the chosen corner of their extents sits at the origin;
	''' lower-left on extents (2,2) to (6,4) moves everything by (-2,-2).
	''' </summary>
	Public Sub Corner(ByRef BlkRec As BlockTableRecord, Optional ByVal CorNum As BoxPosition = BoxPosition.UpperLeft)
		Dim Ext3d As Extents3d = SupExtBlockRec.Extents(BlkRec)
		Dim FinVec As New Vector3d
		Dim Point As Point3d
		Select Case CorNum
			Case BoxPosition.LowerLeft
				Point = SupExtExtents3d.LowerLeft(Ext3d)
				FinVec = Point.GetVectorTo(Point3d.Origin)
			Case BoxPosition.UpperLeft
				Point = SupExtExtents3d.UpperLeft(Ext3d)
				FinVec = Point.GetVectorTo(Point3d.Origin)
			Case BoxPosition.UpperRight
				Point = SupExtExtents3d.UpperRight(Ext3d)
				FinVec = Point.GetVectorTo(Point3d.Origin)
			Case BoxPosition.LowerRight
				Point = SupExtExtents3d.LowerRight(Ext3d)
				FinVec = Point.GetVectorTo(Point3d.Origin)
		End Select
		For Each ObjOid As ObjectId In BlkRec
			Dim Enty As Entity = ObjOid.GetObject(OpenMode.ForWrite)
			Enty.TransformBy(Matrix3d.Displacement(FinVec))
		Next
	End Sub

	''' <summary>
	''' Erases entities in the record. With MatTyp Nothing every entity is erased; otherwise only
	''' those whose runtime type name, such as Line or Circle, appears in the list, compared
	''' case-sensitively by List.Contains.
	''' </summary>
	<System.Runtime.CompilerServices.Extension()>
	Public Sub EmptyContents(ByRef BlkRec As BlockTableRecord, Optional ByVal MatTyp As List(Of String) = Nothing)
		For Each ObjOid As ObjectId In BlkRec
			Dim Del As Boolean = True
			Dim Enty As Entity = ObjOid.GetObject(OpenMode.ForWrite)
			If MatTyp IsNot Nothing Then
				If Not MatTyp.Contains(Enty.GetType.Name) Then Del = False
			End If
			If Del Then
				Enty.Erase()
				Enty.Dispose()
			End If
		Next
	End Sub

	''' <summary>
	''' Unions the extents of every entity. Rays and xlines are infinite, so only their base and
	''' second points are added. Entities whose GeometricExtents throws are left out, and an empty
	''' record returns a default Extents3d.
	''' </summary>
	Public Function Extents(ByVal BlkRec As BlockTableRecord) As Extents3d
		Dim Ext As New Extents3d
		For Each ObjOid As ObjectId In BlkRec
			Dim Enty As Entity = ObjOid.GetObject(OpenMode.ForRead)
			If TypeOf Enty Is Ray Then
				Dim Ray As Ray = TryCast(Enty, Ray)
				Ext.AddPoint(Ray.BasePoint)
				Ext.AddPoint(Ray.SecondPoint)
			ElseIf TypeOf Enty Is Xline Then
				Dim Xlin As Xline = TryCast(Enty, Xline)
				Ext.AddPoint(Xlin.BasePoint)
				Ext.AddPoint(Xlin.SecondPoint)
			Else
				Try
					Ext.AddExtents(Enty.GeometricExtents)
				Catch ex As Exception
				End Try
			End If
		Next
		Return Ext
	End Function

	''' <summary>
	''' Changes only the block's base point, to a corner or the center of its extents. The entities
	''' stay where they are, so existing references of the block are drawn shifted relative to their
	''' insertion points.
	''' </summary>
	Public Sub SetOrigin(ByRef BlkRec As BlockTableRecord, Optional ByVal CorNum As BoxPosition = BoxPosition.UpperLeft)
		Dim Ext3d As Extents3d = SupExtBlockRec.Extents(BlkRec)
		Select Case CorNum
			Case BoxPosition.LowerLeft
				BlkRec.Origin = SupExtExtents3d.LowerLeft(Ext3d)
			Case BoxPosition.UpperLeft
				BlkRec.Origin = SupExtExtents3d.UpperLeft(Ext3d)
			Case BoxPosition.UpperRight
				BlkRec.Origin = SupExtExtents3d.UpperRight(Ext3d)
			Case BoxPosition.LowerRight
				BlkRec.Origin = SupExtExtents3d.LowerRight(Ext3d)
			Case BoxPosition.Center
				BlkRec.Origin = SupExtExtents3d.Center(Ext3d)
		End Select
	End Sub

	''' <summary>
	''' Scales every entity about the origin of the record's coordinates, not about the base point
	''' or the extents; factor 2 moves an entity at (1,1) to (2,2).
	''' </summary>
	Public Sub Scale(ByVal BlkRec As BlockTableRecord, ByVal SclFac As Double)
		Dim Ext3d As New Extents3d
		For Each ObjOid As ObjectId In BlkRec
			Dim Enty As Entity = ObjOid.GetObject(OpenMode.ForWrite)
			Enty.TransformBy(Matrix3d.Scaling(SclFac, Point3d.Origin))
		Next
	End Sub

#End Region

#Region " Get BlockTableRecord Information "

	''' <summary>
	''' Function to get names of all anonymous blocks for dynamic block reference.
	''' </summary>
	''' <param name="BlkNam">Block Name of Iblock Reference</param>
	''' <returns>Full String of names including delimited comma</returns>
	''' <remarks>This does NOT get simple block names, like a door or anything else.</remarks>
	Public Function BlockNames(ByVal BlkNam As String) As String
		' Returns BlkNam, followed for a dynamic block by each anonymous variant's name, each
		' preceded by a comma and a backquote, as in DOOR,`*U12. In AutoCAD wildcard patterns a
		' backquote makes the next character literal, so the asterisk is not read as a wildcard.
		' BlkNam must exist, since the table indexer is read without a Has check.
		BlockNames = BlkNam
		Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction()
			Dim DbBlt As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
			Dim Oid As ObjectId = DbBlt(BlkNam)
			Dim DbBtr As BlockTableRecord = Oid.GetObject(OpenMode.ForRead)
			If DbBtr.IsDynamicBlock Then
				Dim AnOids As ObjectIdCollection = DbBtr.GetAnonymousBlockIds()
				For Each AnoOid As ObjectId In AnOids
					Dim A As BlockTableRecord = AnoOid.GetObject(OpenMode.ForRead)
					BlockNames += ",`" & A.Name
				Next
			End If
			Tr.Commit()
		End Using
	End Function

	''' <summary>
	''' Lists attribute definition tags in upper case, in the record's iteration order; duplicates
	''' are kept.
	''' </summary>
	Public Function TagList(ByVal BlkRec As BlockTableRecord) As List(Of String)
		Dim TagLst As New List(Of String)
		For Each ObjOid As ObjectId In BlkRec
			Dim Enty As Entity = ObjOid.GetObject(OpenMode.ForRead)
			If TypeOf Enty Is AttributeDefinition Then
				Dim AttDef As AttributeDefinition = DirectCast(Enty, AttributeDefinition)
				TagLst.Add(AttDef.Tag.ToUpper)
			End If
		Next
		Return TagLst
	End Function

	''' <summary>
	''' Renders the record off screen to a bitmap of UseWid by UseHgt pixels. It acquires a graphics
	''' kernel with the 3D Drawing requirement and creates an off-screen device, a model and a view
	''' for the record. It then zooms to the record's extents and further by ZomFac, where 0.95
	''' leaves a small margin, before taking the snapshot. The device is one pixel larger each way
	''' than the captured rectangle.
	''' </summary>
	<System.Runtime.CompilerServices.Extension()>
	Public Function ImageCapture(ByVal BlkRec As BlockTableRecord, ByVal UseWid As Integer, _
			ByVal UseHgt As Integer, Optional ByVal ZomFac As Double = 0.95) As System.Drawing.Bitmap
		Dim SnpIcon As New System.Drawing.Bitmap(1, 1)
		Dim Ext3d As Extents3d = SupExtBlockRec.Extents(BlkRec)
		Dim CurZom As Double
		Dim IcoRct As New System.Drawing.Rectangle(0, 0, UseWid, UseHgt)
		Dim GraMgr As Autodesk.AutoCAD.GraphicsSystem.Manager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GraphicsManager
		Dim KerDsc As New Autodesk.AutoCAD.GraphicsSystem.KernelDescriptor()
		KerDsc.addRequirement(Autodesk.AutoCAD.UniqueString.Intern("3D Drawing"))
		Dim GraKer As Autodesk.AutoCAD.GraphicsSystem.GraphicsKernel = Autodesk.AutoCAD.GraphicsSystem.Manager.AcquireGraphicsKernel(KerDsc)
		Dim DevOff As Autodesk.AutoCAD.GraphicsSystem.Device = Nothing
		Dim ModOff As Autodesk.AutoCAD.GraphicsSystem.Model = Nothing
		Try
			DevOff = GraMgr.CreateAutoCADOffScreenDevice(GraKer)
			ModOff = GraMgr.CreateAutoCADModel(GraKer)
			Dim VieOff As Autodesk.AutoCAD.GraphicsSystem.View = GraMgr.CreateAutoCADView(GraKer, BlkRec)
			DevOff.OnSize(New System.Drawing.Size(UseWid + 1, UseHgt + 1))
			DevOff.Add(VieOff)
			DevOff.Update()
			VieOff.Add(BlkRec, ModOff)
			VieOff.ZoomExtents(Ext3d.MinPoint, Ext3d.MaxPoint)
			VieOff.Zoom(ZomFac)
			SnpIcon = VieOff.GetSnapshot(IcoRct)
			' The view is emptied and removed from the device before it is disposed.
			VieOff.EraseAll()
			DevOff.Erase(VieOff)
			VieOff.Dispose()
		Finally
			' The model, device and kernel are released here whether or not the capture succeeded.
			If ModOff IsNot Nothing Then ModOff.Dispose()
			If DevOff IsNot Nothing Then DevOff.Dispose()
			GraKer.Dispose()
		End Try
		Return SnpIcon
	End Function

	''' <summary>
	''' Counts block references by block name, skipping names that begin with an asterisk. Counts
	''' are built in a SortedDictionary and copied into the returned Dictionary in ascending key
	''' order; two DOOR inserts and one WINDOW give DOOR 2 and WINDOW 1.
	''' </summary>
	Public Function InsertCounts(ByRef BlkRec As BlockTableRecord) As Dictionary(Of String, Integer)
		Dim BlkDic As New SortedDictionary(Of String, Integer)
		For Each ObjOid As ObjectId In BlkRec
			Dim Enty As Entity = ObjOid.GetObject(OpenMode.ForRead)
			If GenStrings.SplitLast(Enty.GetType.ToString, "") = "BlockReference" Then
				Dim BlkRef As BlockReference = TryCast(Enty, BlockReference)
				If Not BlkRef.Name.StartsWith("*") Then
					If Not BlkDic.ContainsKey(BlkRef.Name) Then
						BlkDic.Add(BlkRef.Name, 1)
					Else
						BlkDic(BlkRef.Name) += 1
					End If
				End If
			End If
		Next
		Dim RetDic As New Dictionary(Of String, Integer)
		For Each KeyVal As KeyValuePair(Of String, Integer) In BlkDic
			RetDic.Add(KeyVal.Key, KeyVal.Value)
		Next
		Return RetDic
	End Function

#End Region

#Region " Settings "

	''' <summary>
	''' Makes sure a block definition named BlkNam exists, loading it from DefFol\BlkNam.dwg through
	''' SupExtDatabase.BlockLoad when it is missing. Returns True when the block is already present,
	''' otherwise BlockLoad's result. The transaction is committed only on the load branch; the
	''' other branch changes nothing.
	''' </summary>
	Public Function LoadFromPath(ByVal DefFol As String, ByVal BlkNam As String) As Boolean
		LoadFromPath = False
		Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction()
			Using BndRec As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead, False)
				If Not BndRec.Has(BlkNam) Then
					LoadFromPath = SupExtDatabase.BlockLoad(ActDbs, DefFol & "\" & BlkNam & ".dwg", BlkNam)
					Tr.Commit()
				Else
					LoadFromPath = True
				End If
			End Using
		End Using
	End Function

	''' <summary>
	''' Sends the entity to the back of the record's draw order, opening the draw order table for
	''' write.
	''' </summary>
	Public Sub MoveToBottom(ByRef BlkRec As BlockTableRecord, ByVal ObjOid As ObjectId)
		Dim DraTab As DrawOrderTable = BlkRec.DrawOrderTableId.GetObject(OpenMode.ForWrite)
		DraTab.MoveToBottom(SupExtObjectId.ToCollection(ObjOid))
	End Sub

	''' <summary>
	''' List form of MoveToBottom, moving all given entities in one call.
	''' </summary>
	Public Sub MoveToBottom(ByRef BlkRec As BlockTableRecord, ByVal OidLst As List(Of ObjectId))
		Dim DraTab As DrawOrderTable = BlkRec.DrawOrderTableId.GetObject(OpenMode.ForWrite)
		DraTab.MoveToBottom(SupExtObjectId.ToCollection(OidLst))
	End Sub

	''' <summary>
	''' Brings the given entities to the front of the record's draw order.
	''' </summary>
	Public Sub MoveToTop(ByRef BlkRec As BlockTableRecord, ByVal OidLst As List(Of ObjectId))
		Dim DraTab As DrawOrderTable = BlkRec.DrawOrderTableId.GetObject(OpenMode.ForWrite)
		DraTab.MoveToTop(SupExtObjectId.ToCollection(OidLst))
	End Sub

	''' <summary>
	''' Copies general properties such as layer, color and linetype from RefEnt onto every entity in
	''' the record.
	''' </summary>
	Public Sub SetProperties(ByRef BlkRec As BlockTableRecord, ByVal RefEnt As Entity)
		For Each ObjOid As ObjectId In BlkRec
			Dim Enty As Entity = ObjOid.GetObject(OpenMode.ForWrite)
			Enty.SetPropertiesFrom(RefEnt)
		Next
	End Sub

	''' <summary>
	''' Writes the record as a standalone drawing. Wblock copies it into a new database, the
	''' record's Comments go into the drawing summary, and its PreviewIcon becomes the thumbnail.
	''' The drawing is then saved in the current DWG format. With BakFil True, GenSystem.BackupFile
	''' runs on FilNam first.
	''' </summary>
	Public Sub WriteToFile(ByVal BlkRec As BlockTableRecord, ByVal FilNam As String, Optional ByVal BakFil As Boolean = False)
		If BakFil Then GenSystem.BackupFile(FilNam, True)
		Using NewDb As Autodesk.AutoCAD.DatabaseServices.Database = ActDbs.Wblock(BlkRec.ObjectId)
			Using NewTr As Transaction = NewDb.TransactionManager.StartTransaction()
				If GenStrings.IsValid(BlkRec.Comments) Then
					Dim NewBld As New DatabaseSummaryInfoBuilder(NewDb.SummaryInfo)
					NewBld.Comments = BlkRec.Comments
					NewDb.SummaryInfo = NewBld.ToDatabaseSummaryInfo
				End If
				' Regenmode True turns on automatic regeneration in the saved drawing.
				NewDb.Regenmode = True
				If BlkRec.PreviewIcon IsNot Nothing Then NewDb.ThumbnailBitmap = BlkRec.PreviewIcon
				NewDb.SaveAs(FilNam, DwgVersion.Current)
				NewTr.Commit()
			End Using
		End Using
	End Sub

#End Region

#Region " Private "

	''' <summary>
	''' Angle of the vector from BegPnt to EndPnt on the XY plane, measured from +X in the range 0
	''' to 2π; from (0,0) to (0,1) it is π/2.
	''' </summary>
	Private Function AngleFromX(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Double
		Dim PlnXy As New Plane(New Point3d(0, 0, 0), New Vector3d(0, 0, 1))
		Dim UseVec As Vector3d = EndPnt - BegPnt
		Return UseVec.AngleOnPlane(PlnXy)
	End Function

	''' <summary>
	''' Offsets BasPnt by HorDis in the XY plane at UseAng radians, keeping Z; base (1,1,5) with
	''' angle 0 and distance 2 gives (3,1,5).
	''' </summary>
	Private Function PntPolarX(ByVal BasPnt As Point3d, ByVal UseAng As Double, ByVal HorDis As Double) As Point3d
		PntPolarX = Nothing
		Dim HorX As Double = HorDis * Math.Cos(UseAng)
		Dim VerY As Double = HorDis * Math.Sin(UseAng)
		PntPolarX = New Point3d(BasPnt.X + HorX, BasPnt.Y + VerY, BasPnt.Z)
	End Function

#End Region

End Module
