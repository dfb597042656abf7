Option Explicit On
Option Infer Off

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Extension helpers that read the end points of Leader and MLeader objects.
''' </summary>
Public Module SupExtLeader

    ''' <summary>
    ''' Get the Leader Start Point
    ''' </summary>
    ''' <param name="LeaObj">Leader</param>
    ''' <returns>Point</returns>
    <Runtime.CompilerServices.Extension>
    Public Function BasePoint(ByVal LeaObj As Leader) As Point3d
        ' Leader derives from Curve, so its first and last vertices come through StartPoint and
        ' EndPoint.
        Return CType(LeaObj, Curve).StartPoint
    End Function

    ''' <summary>
    ''' Get the Leader End Point
    ''' </summary>
    ''' <param name="LeaObj">Leader</param>
    ''' <returns>Point</returns>
    <Runtime.CompilerServices.Extension>
    Public Function TipPoint(ByVal LeaObj As Leader) As Point3d
        Return CType(LeaObj, Curve).EndPoint
    End Function

    ''' <summary>
    ''' Get the MultiLeader Start Point
    ''' </summary>
    ''' <param name="MleObj">MLeader</param>
    ''' <returns>Point</returns>
    <Runtime.CompilerServices.Extension>
    Public Function BasePoint(ByVal MleObj As MLeader) As Point3d
        Dim PntEnd As Point3d
        Try
            ' Leader line index 0 is tried first and index 1 only if that throws. An exception
            ' from index 1 reaches the caller.
            PntEnd = MleObj.GetFirstVertex(0)
        Catch Ex As Exception
            PntEnd = MleObj.GetFirstVertex(1)
        End Try
        Return PntEnd
    End Function

    ''' <summary>
    ''' Get the MultiLeader End Point
    ''' </summary>
    ''' <param name="MleObj">MLeader</param>
    ''' <returns>Point</returns>
    <Runtime.CompilerServices.Extension>
    Public Function TipPoint(ByVal MleObj As MLeader) As Point3d
        Dim PntEnd As Point3d
        Try
            ' This uses the same index 0 then 1 fallback as BasePoint.
            PntEnd = MleObj.GetLastVertex(0)
        Catch Ex As Exception
            PntEnd = MleObj.GetLastVertex(1)
        End Try
        Return PntEnd
    End Function

End Module
