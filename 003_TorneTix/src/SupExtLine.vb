Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' This module has function that extend the Line class.
''' </summary>
''' <remarks></remarks>
Public Module SupExtLine

    ''' <summary>
    ''' What is the length of this line, ignoring the elevations.
    ''' </summary>
    ''' <param name="LinObj">The Line.</param>
    ''' <returns>Length.</returns>
    ''' <remarks>2D Length extends a Line.</remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function Length2D(ByVal LinObj As Line) As Double
        Return Distance(LinObj.StartPoint, LinObj.EndPoint, False)
    End Function

    ''' <summary>
    ''' Will place a point at the middle of this line.
    ''' </summary>
    ''' <param name="LinObj">The Line.</param>
    ''' <returns>Point3d.</returns>
    ''' <remarks>The midpoint of a Line.</remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function MidPoint(ByVal LinObj As Line) As Point3d
        ' For a Line the parameter runs from 0 at the start to EndParam at the end, so half of it
        ' is the middle.
        Return LinObj.GetPointAtParameter(LinObj.EndParam * 0.5)
    End Function

    ''' <summary>
    ''' Does a projection onto a Line, and returns a ponit.
    ''' </summary>
    ''' <param name="LinObj">The Line.</param>
    ''' <param name="PrjPnt">The Point.</param>
    ''' <returns>Point3d.</returns>
    ''' <remarks>Extends a Line.</remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function SnapPoint(ByVal LinObj As Line, ByVal PrjPnt As Point3d) As Point3d
        ' CofOne is the signed offset of the point from the line divided by the squared plan
        ' length. Example: line (0,0)-(10,0) and point (3,4) give CofOne -0.4 and the foot (3,0).
        ' A line whose start and end coincide in plan gives a zero divisor here.
        Dim CofOne As Double = ((LinObj.EndPoint.Y - LinObj.StartPoint.Y) * (PrjPnt.X - LinObj.StartPoint.X) - (LinObj.EndPoint.X - LinObj.StartPoint.X) * (PrjPnt.Y - LinObj.StartPoint.Y)) / ((LinObj.EndPoint.Y - _
                LinObj.StartPoint.Y) ^ 2 + (LinObj.EndPoint.X - LinObj.StartPoint.X) ^ 2)
        Dim PrjPtX As Double = PrjPnt.X - CofOne * (LinObj.EndPoint.Y - LinObj.StartPoint.Y)
        Dim PrjPtY As Double = PrjPnt.Y + CofOne * (LinObj.EndPoint.X - LinObj.StartPoint.X)

        'For the elevation take the ratio of the start point over the Length of the Line.
        Dim LinDis2D As Double = Distance(LinObj.StartPoint, New Point3d(PrjPtX, PrjPtY, 0), False) * Math.Sign((PrjPtX - LinObj.StartPoint.X) * (LinObj.EndPoint.X - LinObj.StartPoint.X) + (PrjPtY - LinObj.StartPoint.Y) * (LinObj.EndPoint.Y - LinObj.StartPoint.Y))
        Dim LinLen2D As Double = Distance(LinObj.StartPoint, LinObj.EndPoint, False)
        ' Elevation is interpolated by plan distance from the start, so a foot 3 of 10 along gets
        ' start Z plus 30% of the rise.
        Dim PrjPtZ As Double = LinObj.StartPoint.Z + (LinDis2D / LinLen2D) * (LinObj.EndPoint.Z - LinObj.StartPoint.Z)
        Return New Point3d(PrjPtX, PrjPtY, PrjPtZ)

    End Function
End Module
