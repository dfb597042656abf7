Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
''' <summary>
''' Converts a region's boundary into polylines and closed curves.
''' </summary>
Public Module SupExtRegion
#Region "ToPolylines"
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToPolylines(ByVal RegObj As Region) As DBObjectCollection

        Dim PlyLst As New DBObjectCollection
        ' Explode produces objects that are not in any database; the ones returned in PlyLst
        ' pass to the caller.
        Dim CrvLst As New DBObjectCollection : RegObj.Explode(CrvLst)

        ' Plane at the origin with a Z normal: Convert2d drops Z and PlaneToWorld maps back to
        ' world.
        Using RegPln As New Plane(New Point3d(0, 0, 0), Vector3d.ZAxis)

            Dim RegLop As Boolean = False

            While Not RegLop

                Dim CrvQty As Integer = 0
                Dim DroQty As Integer = 0
                Dim StrChk As Integer = -1

                'Cycle through extracted curves
                For CrvInd As Integer = 0 To CrvLst.Count - 1
                    If CrvInd >= CrvLst.Count Then Exit For

                    ' Non-curves, such as nested regions from the explode, are counted in
                    ' DroQty and never chained.
                    Dim CrvChk As Curve = TryCast(CrvLst(CrvInd), Curve)
                    If CrvChk Is Nothing Then
                        'Isn't a curve
                        DroQty = DroQty + 1

                    ElseIf CrvChk.Closed Then
                        'Is closed...add to return collection
                        PlyLst.Add(CrvChk)
                        CrvLst.Remove(CrvChk)
                        ' Removal shifts later items down one, so the index steps back to
                        ' revisit the same slot.
                        CrvInd = CrvInd - 1

                        If CrvLst.Count = 0 Then
                            Exit For
                        End If

                    Else
                        CrvQty = CrvQty + 1
                        'Not closed and not a point...possibly could be used to start a polyline
                        If StrChk = -1 Then
                            'And it hasn't been found yet
                            StrChk = CrvInd
                        End If

                    End If

                Next

                'Start building polyline
                If StrChk >= 0 Then
                    Dim Crv As Curve = CrvLst(StrChk)
                    Dim Pol As New Polyline
                    Pol.SetPropertiesFrom(RegObj)
                    ' The first curve supplies two vertices; its bulge sits on the start
                    ' vertex, read in the curve's own direction.
                    Pol.AddVertexAt(Pol.NumberOfVertices, Crv.StartPoint.Convert2d(RegPln), RegionBulge(Crv, False), 0, 0)
                    Pol.AddVertexAt(Pol.NumberOfVertices, Crv.EndPoint.Convert2d(RegPln), 0, 0, 0)
                    CrvLst.Remove(Crv)

                    Dim PolPnt As Point3d = Crv.EndPoint
                    Crv.Dispose()
                    ' One above the count so the loop enters. It stops once a pass removes
                    ' nothing or only non-curves remain.
                    Dim PntQty As Integer = CrvLst.Count + 1
                    While CrvLst.Count > DroQty And CrvLst.Count < PntQty
                        PntQty = CrvLst.Count
                        For Each CrvObj As DBObject In CrvLst
                            Dim CrvChk As Curve = TryCast(CrvObj, Curve)
                            If Not CrvChk Is Nothing Then
                                ' Point3d equality uses the global tolerance, so ends need
                                ' only match within it.
                                If CrvChk.StartPoint = PolPnt OrElse CrvChk.EndPoint = PolPnt Then
                                    ' A curve met at its end point is walked backwards, which
                                    ' flips the bulge sign.
                                    Dim BulVal As Double = RegionBulge(CrvChk, (CrvChk.EndPoint = PolPnt))
                                    ' The bulge belongs to the segment that starts at the
                                    ' current last vertex.
                                    If Not BulVal = 0 Then Pol.SetBulgeAt(Pol.NumberOfVertices - 1, BulVal)
                                    If CrvChk.StartPoint = PolPnt Then
                                        PolPnt = CrvChk.EndPoint
                                    Else
                                        PolPnt = CrvChk.StartPoint
                                    End If
                                    Pol.AddVertexAt(Pol.NumberOfVertices, PolPnt.Convert2d(RegPln), 0, 0, 0)
                                    CrvLst.Remove(CrvChk)
                                    CrvChk.Dispose()
                                    ' Leaves the enumeration because the collection just
                                    ' changed; the next While pass rescans.
                                    Exit For
                                End If
                            End If
                        Next
                    End While
                    ' A chain back at its start is closed instead of repeating its first vertex.
                    If Pol.NumberOfVertices > 2 AndAlso PolPnt.Convert2d(RegPln) = Pol.GetPoint2dAt(0) Then Pol.RemoveVertexAt(Pol.NumberOfVertices - 1) : Pol.Closed = True

                    Pol.TransformBy(Matrix3d.PlaneToWorld(RegPln))
                    PlyLst.Add(Pol)

                    If CrvLst.Count = DroQty Then
                        RegLop = True
                    End If
                End If

                ' Leftover nested regions are expanded recursively and their results appended.
                If DroQty > 0 AndAlso CrvLst.Count > 0 Then
                    For Each DbjObj As DBObject In CrvLst
                        Dim RegChk As Region = TryCast(DbjObj, Region)
                        If Not RegChk Is Nothing Then
                            Dim RegClc As DBObjectCollection = RegChk.ToPolylines
                            For Each CrvObj As DBObject In RegClc
                                PlyLst.Add(CrvObj)
                            Next
                            CrvLst.Remove(RegChk)
                            RegChk.Dispose()
                        End If
                    Next
                End If

                If CrvLst.Count = 0 Then
                    RegLop = True
                End If

            End While

        End Using 'RegPln

        Return PlyLst

    End Function
    '<doc>
    'Determine the bulge necessary for the given curve.  If it is an arc it will be used to calculate,
    'otherwise it won't.  It requires the curve being used and a boolean to determine direction of the bulge.
    '</doc>
    '<system>Drawing</system>
    Private Function RegionBulge(ByVal CrvObj As Curve, ByVal ClkWis As Boolean) As Double
        Dim AcRtn As Double = 0
        Dim ArcObj As Arc = TryCast(CrvObj, Arc)

        If Not ArcObj Is Nothing Then
            Dim SrtAng As Double
            ' Arc angles run counterclockwise in radians; a start above the end means the arc
            ' crosses zero, so a full turn is subtracted.
            If ArcObj.StartAngle > ArcObj.EndAngle Then
                'Wraps circle so the start angle is shifted back by a full turn
                SrtAng = ArcObj.StartAngle - 2 * 4 * Math.Atan(1.0)
            Else
                SrtAng = ArcObj.StartAngle
            End If

            'Bulge is the tangent of a quarter of the included angle
            AcRtn = Math.Tan((ArcObj.EndAngle - SrtAng) * 0.25)

            'Counter clockwise is positive on a bulge, clockwise is negative
            If ClkWis Then AcRtn = -AcRtn
        End If

        Return AcRtn
    End Function
#End Region

End Module
