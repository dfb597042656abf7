#Region "Namespaces"
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows
#End Region

''' <summary>
''' Both checks round each component to 8 places first, so a residue such as 1E-9 counts as 0.
''' </summary>
Public Module SupExtVector3d

	'''####################################################################################################


	' Purpose: Check if a vector is Normal on the active OCS
	'''<summary>Check if a vector is Normal on the active OCS</summary>
	''' <param name="ChkVec">Check Vector to evaluate</param>
	''' <returns>Boolean</returns>
	''' <remarks></remarks>
	<System.Runtime.CompilerServices.Extension()>
	Public Function IsNormal(ChkVec As Vector3d) As Boolean

		'ok let get deflected
		Dim Deftrn As Boolean = False

		'the vector must be 0,0,1 within the rounding limit
		If DotNetSupp.GenDouble.RoundTo(ChkVec.X, 8).Equals(0) Then
			If DotNetSupp.GenDouble.RoundTo(ChkVec.Y, 8).Equals(0) Then
				' Z has to round to exactly 1, so only a unit vector along +Z passes; (0,0,2) or
				' (0,0,0.9999) returns False.
				If DotNetSupp.GenDouble.RoundTo(ChkVec.Z, 8).Equals(1) Then
					Deftrn = True
				End If
			End If
		End If

		'return the results
		Return Deftrn

	End Function
	''' <summary>
	''' Is the vector Inverted on the active OCS
	''' </summary>
	''' <param name="ChkVec">Check Vector to evaluate</param>
	''' <returns>Boolean</returns>
	<System.Runtime.CompilerServices.Extension()>
	Public Function IsInverted(ChkVec As Vector3d) As Boolean

		'ok let get deflected
		Dim Deftrn As Boolean = False

		If DotNetSupp.GenDouble.RoundTo(ChkVec.X, 8).Equals(0) Then
			If DotNetSupp.GenDouble.RoundTo(ChkVec.Y, 8).Equals(0) Then
				' This mirrors IsNormal: only a unit vector along -Z returns True.
				If DotNetSupp.GenDouble.RoundTo(ChkVec.Z, 8).Equals(-1) Then
					Deftrn = True
				End If
			End If
		End If

		'return the results
		Return Deftrn

	End Function

End Module
