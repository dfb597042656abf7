Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports otg = Autodesk.AutoCAD.GraphicsInterface

Public Module SupExtViews

	''' <summary>
	''' Based on a point list of 4 point
	''' that represent a rectangle looking
	''' clock wise starting lower left corner
	''' set a view accordingly.
	''' </summary>
	''' <param name="VueRec">View record to work with</param>
	''' <param name="PntLst">Outter boundary is 4 coords</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Sub SetByRectangle(ByRef VueRec As ViewTableRecord, PntLst As List(Of Point3d))

		'Calculate the center of rectangle
		Dim RecCtr As Point3d = SupExtPoint3d.HalfWayTo(PntLst.Item(0), PntLst.Item(2))

		'Define view parameters
		VueRec.CenterPoint = SupExtPoint3d.To2D(RecCtr)
		' Points run clockwise from the lower left, so 0→1 is the left side (height), 0→3 is the
		' bottom side (width) and 0→2 is the diagonal used for the center. A list with fewer than
		' four points throws.
		VueRec.Height = SupExtMath.Distance(PntLst.Item(0), PntLst.Item(1), False)
		VueRec.Width = SupExtMath.Distance(PntLst.Item(0), PntLst.Item(3), False)
		' The twist is taken from the direction of the bottom edge 0→3.
		VueRec.ViewTwist = -DotNetSupp.GenMath.Azimuth2Math(SupExtMath.Azimuth(PntLst.Item(0), PntLst.Item(3)))
		VueRec.Target = New Point3d(0, 0, 0)
		' The target and UCS are set here because the matrix below reads them.
		VueRec.SetUcsToWorld()

		'Get UCS matrix i.e. UCS to world coordinate transformation matrix
		Dim UsrMtx As Matrix3d = Matrix3d.PlaneToWorld(VueRec.ViewDirection)
		UsrMtx = UsrMtx.PreMultiplyBy(Matrix3d.Displacement(VueRec.Target - Point3d.Origin))
		UsrMtx = UsrMtx.PreMultiplyBy(Matrix3d.Rotation(-VueRec.ViewTwist, VueRec.ViewDirection, VueRec.Target))

		'Get world to UCS transformation matrix
		Dim WrdMtx As Matrix3d = UsrMtx.Inverse()

		'The UCS origin is now @ (0,0,0), so we need to shift the view
		'center accordingly.
		VueRec.CenterPoint = SupExtPoint3d.To2D(RecCtr.TransformBy(WrdMtx))

	End Sub

End Module
