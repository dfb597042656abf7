' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): more entity and curve members (fields, reactors, projections, conversions).
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Partial Public MustInherit Class Entity
        ''' <summary>Whether the entity holds a field (only multiline texts keep one in the stand-in).</summary>
        Public ReadOnly Property HasFields As Boolean
            Get
                Dim M As MText = TryCast(Me, MText)
                Return M IsNot Nothing AndAlso M.FieldObj IsNot Nothing
            End Get
        End Property
        ''' <summary>The stand-in attaches no persistent reactors.</summary>
        Public Function HasPersistentReactor(ByVal ReactorId As ObjectId) As Boolean
            Return False
        End Function
        Public Function GetField() As ObjectId
            Return ObjectId.Null
        End Function
    End Class

    Partial Public MustInherit Class Curve
        ''' <summary>The curve projected along Direction onto the plane: a line stays a line; circles, arcs and polylines stay
        ''' what they are where the plane and the direction are along their normal; anything else becomes a 3D polyline
        ''' through the projected points (arcs in 64 pieces).</summary>
        Public Function GetProjectedCurve(ByVal Pln As Plane, ByVal Direction As Vector3d) As Curve
            Dim N As Vector3d = Pln.Normal.GetNormal()
            Dim D As Vector3d = Direction.GetNormal()
            If Math.Abs(D.DotProduct(N)) < 0.000000001 Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "projection direction lies in the plane")
            Dim O As Point3d = Pln.PointOnPlane
            Dim Prj As Func(Of Point3d, Point3d) = Function(P) P - D * (O.GetVectorTo(P).DotProduct(N) / D.DotProduct(N))
            Dim Along As Boolean = D.IsParallelTo(N)
            Dim Res As Curve = Nothing
            If TypeOf Me Is Line Then
                Res = New Line(Prj(StartPoint), Prj(EndPoint))
            ElseIf Along AndAlso TypeOf Me Is Circle AndAlso CType(Me, Circle).Normal.IsParallelTo(N) Then
                Dim C As Circle = CType(Me, Circle)
                Res = New Circle(Prj(C.Center), C.Normal, C.Radius)
            ElseIf Along AndAlso TypeOf Me Is Arc AndAlso CType(Me, Arc).Normal.IsParallelTo(N) Then
                Dim A As Arc = CType(Me, Arc)
                Res = New Arc(Prj(A.Center), A.Normal, A.Radius, A.StartAngle, A.EndAngle)
            ElseIf Along AndAlso N.IsParallelTo(Vector3d.ZAxis) AndAlso Segs().All(Function(S) Not S.IsArc OrElse S.Normal.IsParallelTo(Vector3d.ZAxis)) AndAlso (TypeOf Me Is Polyline OrElse TypeOf Me Is Polyline2d) Then
                Dim Pl As New Polyline()
                Dim Ss As List(Of Seg) = Segs()
                For I As Integer = 0 To Ss.Count - 1
                    Dim P As Point3d = Prj(Ss(I).P0)
                    Pl.AddVertexAt(I, New Point2d(P.X, P.Y), If(Ss(I).IsArc, Math.Tan(Ss(I).Sweep / 4) * Math.Sign(Ss(I).Normal.Z), 0), 0, 0)
                Next
                If Not Closed Then
                    Dim P As Point3d = Prj(EndPoint)
                    Pl.AddVertexAt(Ss.Count, New Point2d(P.X, P.Y), 0, 0, 0)
                End If
                Pl.Closed = Closed
                Pl.Elevation = Prj(StartPoint).Z
                Res = Pl
            Else
                ' A circle or arc projected at a slant comes out of this branch as a 3D polyline
                ' of chords, 64 per arc. AutoCAD instead returns an ellipse for such a projection.
                Dim Pts As New Point3dCollection()
                Dim Ss As List(Of Seg) = Segs()
                For Each S As Seg In Ss
                    Dim K As Integer = If(S.IsArc, 64, 1)
                    For J As Integer = 0 To K - 1
                        Pts.Add(Prj(S.PointAt(J / K)))
                    Next
                Next
                If Not Closed Then Pts.Add(Prj(EndPoint))
                Res = New Polyline3d(Poly3dType.SimplePoly, Pts, Closed)
            End If
            Res.SetPropertiesFrom(Me)
            Return Res
        End Function
        ''' <summary>Where the two curves' projections onto the plane cross, given as points of this curve.</summary>
        Public Sub IntersectWith(ByVal Other As Entity, ByVal Mode As Intersect, ByVal ProjectionPlane As Plane, ByVal Points As Point3dCollection, ByVal ThisGraphicSystemMarker As IntPtr, ByVal OtherGraphicSystemMarker As IntPtr)
            ' Both graphics system marker arguments are ignored, so the whole of each curve is
            ' always intersected. In AutoCAD, nonzero markers pick out a subentity to intersect.
            Dim B As Curve = TryCast(Other, Curve)
            If B Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NotApplicable, "IntersectWith " & Other.GetType().Name)
            Dim N As Vector3d = ProjectionPlane.Normal
            Dim ToXY As Matrix3d = Matrix3d.WorldToPlane(New Plane(ProjectionPlane.PointOnPlane, N))
            Dim Pa As Curve = GetProjectedCurve(ProjectionPlane, N), Pb As Curve = B.GetProjectedCurve(ProjectionPlane, N)
            Pa.TransformBy(ToXY) : Pb.TransformBy(ToXY)
            Dim Found As New Point3dCollection()
            IntersectCurves(Pa, Pb, Mode, Found)
            Dim Back As Matrix3d = ToXY.Inverse()
            For Each P As Point3d In Found
                Dim Q As Point3d = GetClosestPointTo(P.TransformBy(Back), N, Mode = Intersect.ExtendThis OrElse Mode = Intersect.ExtendBoth)
                Points.Add(Q)
            Next
        End Sub
        Public Sub IntersectWith(ByVal Other As Entity, ByVal Mode As Intersect, ByVal ProjectionPlane As Plane, ByVal Points As Point3dCollection, ByVal ThisGraphicSystemMarker As Long, ByVal OtherGraphicSystemMarker As Long)
            IntersectWith(Other, Mode, ProjectionPlane, Points, IntPtr.Zero, IntPtr.Zero)
        End Sub
        Public Function GetOrthoProjectedCurve(ByVal Pln As Plane) As Curve
            Return GetProjectedCurve(Pln, Pln.Normal)
        End Function
    End Class

    Partial Public Class Polyline
        ''' <summary>The same vertices, bulges and widths as an old-style 2D polyline.</summary>
        Public Function ConvertTo(ByVal TransferId As Boolean) As Polyline2d
            Dim Pts As New Point3dCollection()
            Dim Bs As New List(Of Double)
            For I As Integer = 0 To NumberOfVertices - 1
                Dim P As Point2d = GetPoint2dAt(I)
                Pts.Add(New Point3d(P.X, P.Y, Elevation))
                Bs.Add(GetBulgeAt(I))
            Next
            Dim Pl As New Polyline2d(Poly2dType.SimplePoly, Pts, Elevation, Closed, 0, 0, Bs)
            Dim K As Integer = 0
            For Each V As Vertex2d In Pl.Vertices
                V.StartWidth = GetStartWidthAt(K) : V.EndWidth = GetEndWidthAt(K) : K += 1
            Next
            Pl.Normal = Normal : Pl.Thickness = Thickness
            Pl.SetPropertiesFrom(Me)
            If TransferId AndAlso Db IsNot Nothing Then
                Dim Own As BlockTableRecord = CType(Owner, BlockTableRecord)
                Own.AppendEntity(Pl)
                Db.TransactionManager.AddNewlyCreatedDBObject(Pl, True)
                Pl.SwapIdWith(ObjectId, True, True)
                [Erase]()
            End If
            Return Pl
        End Function
    End Class

End Namespace
