Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Arc helpers.
''' </summary>
Public NotInheritable Class SupExtArc

    ''' <summary>
    ''' The polyline bulge of the arc: the tangent of a quarter of its included angle, negative when
    ''' the arc runs clockwise seen from above (its normal points down).
    ''' </summary>
    Public Shared Function Bulge(ByVal ArcEnt As Arc) As Double
        Dim IncAng As Double = ArcEnt.EndAngle - ArcEnt.StartAngle
        If IncAng < 0 Then IncAng += 2 * Math.PI
        Bulge = Math.Tan(IncAng / 4)
        If ArcEnt.Normal.Z < 0 Then Bulge = -Bulge
    End Function

    ''' <summary>
    ''' The point halfway along the arc.
    ''' </summary>
    Public Shared Function MidPoint(ByVal ArcEnt As Arc) As Point3d
        Return ArcEnt.GetPointAtDist(ArcEnt.Length * 0.5)
    End Function

End Class
