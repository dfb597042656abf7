' Stand-in for the host's .NET API (Autodesk.AutoCAD.EditorInput): _JOINFEATURES and _OFFSETFEATURE run through Editor.Command.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Civ = Autodesk.Civil.DatabaseServices

Namespace Autodesk.AutoCAD.EditorInput

    Partial Public Class Editor

        ''' <summary>
        ''' JOINFEATURES: the feature line to join to, then the objects to join, an empty string ends. Each curve that meets
        ''' the feature line's end or start (in either direction) adds its vertices there, until none meets; a feature line whose
        ''' ends meet is closed. The joined objects are erased.
        ''' </summary>
        Private Sub JoinFeatures(ByVal Args As List(Of Object))
            If Args.Count = 0 OrElse Not TypeOf Args(0) Is ObjectId Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "JOINFEATURES: answers the stand-in does not take")
            Using Tr As Transaction = Document.Database.TransactionManager.StartTransaction()
                Dim F As Civ.FeatureLine = TryCast(Tr.GetObject(CType(Args(0), ObjectId), OpenMode.ForWrite), Civ.FeatureLine)
                If F Is Nothing Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "JOINFEATURES: not a feature line")
                Dim Rest As List(Of Curve) = Args.Skip(1).TakeWhile(Function(A) TypeOf A Is ObjectId).Select(Function(A) TryCast(Tr.GetObject(CType(A, ObjectId), OpenMode.ForWrite), Curve)).Where(Function(C) C IsNot Nothing AndAlso C IsNot F).ToList()
                Dim Joined As Boolean = True
                While Joined AndAlso Rest.Count > 0 AndAlso Not F.ClosedCurve()
                    Joined = False
                    For Each C As Curve In Rest
                        Dim Segs As List(Of Seg) = C.Segs()
                        Dim Pts As New List(Of Point3d)(Segs.Select(Function(S) S.P0)) From {Segs(Segs.Count - 1).P1}
                        Dim Blg As New List(Of Double)(Segs.Select(Function(S) If(S.IsArc, Math.Tan(S.Sweep / 4) * Math.Sign(S.Normal.Z), 0.0))) From {0.0}
                        Dim AtEnd As Boolean = Meets(F.Pts(F.Pts.Count - 1), Pts(0)) OrElse Meets(F.Pts(F.Pts.Count - 1), Pts(Pts.Count - 1))
                        If Not AtEnd AndAlso Not Meets(F.Pts(0), Pts(0)) AndAlso Not Meets(F.Pts(0), Pts(Pts.Count - 1)) Then Continue For
                        ' Walked so that it starts where it meets the line's end (or ends where it meets the line's start).
                        If Meets(If(AtEnd, F.Pts(F.Pts.Count - 1), F.Pts(0)), If(AtEnd, Pts(Pts.Count - 1), Pts(0))) Then
                            Pts.Reverse() : Blg.RemoveAt(Blg.Count - 1) : Blg.Reverse() : Blg = Blg.Select(Function(B) -B).ToList() : Blg.Add(0)
                        End If
                        If AtEnd Then
                            F.Bulges(F.Bulges.Count - 1) = Blg(0)
                            For I As Integer = 1 To Pts.Count - 1
                                F.Pts.Add(Pts(I)) : F.IsPI.Add(True) : F.Bulges.Add(Blg(I))
                            Next
                        Else
                            For I As Integer = Pts.Count - 2 To 0 Step -1
                                F.Pts.Insert(0, Pts(I)) : F.IsPI.Insert(0, True) : F.Bulges.Insert(0, Blg(I))
                            Next
                        End If
                        C.Erase() : Rest.Remove(C) : Joined = True
                        Exit For
                    Next
                End While
                Tr.Commit()
            End Using
        End Sub

        Private Shared Function Meets(ByVal A As Point3d, ByVal B As Point3d) As Boolean
            Return Math.Abs(A.X - B.X) <= 0.0001 AndAlso Math.Abs(A.Y - B.Y) <= 0.0001
        End Function

        ''' <summary>
        ''' OFFSETFEATURE: the offset distance, the feature line, a point on the side to offset to, the elevation difference;
        ''' an empty string ends. A new feature line (the original's layer, style and site) runs at that distance on the picked
        ''' side (the side of the segment nearest the point), each point raised by the elevation difference.
        ''' </summary>
        Private Sub OffsetFeature(ByVal Args As List(Of Object))
            If Args.Count < 4 OrElse Not TypeOf Args(1) Is ObjectId OrElse Not TypeOf Args(2) Is Point3d Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "OFFSETFEATURE: answers the stand-in does not take")
            Dim Dist As Double = Convert.ToDouble(Args(0)), Pik As Point3d = CType(Args(2), Point3d), Elv As Double = Convert.ToDouble(Args(3))
            Using Tr As Transaction = Document.Database.TransactionManager.StartTransaction()
                Dim F As Civ.FeatureLine = TryCast(Tr.GetObject(CType(Args(1), ObjectId), OpenMode.ForRead), Civ.FeatureLine)
                If F Is Nothing Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "OFFSETFEATURE: not a feature line")
                Dim Segs As List(Of Seg) = F.Segs()
                ' The picked side: right of the nearest segment (outside of a counter-clockwise arc) offsets by +Dist.
                Dim Flat As New Point3d(Pik.X, Pik.Y, 0)
                Dim Near As Seg = Segs.OrderBy(Function(S) Flatten(S).PointAt(Flatten(S).ClosestT(Flat, False, False)).DistanceTo(Flat)).First()
                Dim Right As Boolean
                If Near.IsArc Then
                    Right = (New Point3d(Near.C.X, Near.C.Y, 0).DistanceTo(Flat) > Near.R) = (Near.Normal.Z > 0)
                Else
                    Right = (Near.P1.X - Near.P0.X) * (Pik.Y - Near.P0.Y) - (Near.P1.Y - Near.P0.Y) * (Pik.X - Near.P0.X) < 0
                End If
                Dim Off As List(Of Seg) = OffsetChain.Offset(Segs, If(Right, Dist, -Dist), F.ClosedCurve())
                If Off.Count <> Segs.Count Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "OFFSETFEATURE: the distance is too large for an arc")
                Dim N As New Civ.FeatureLine() With {.SiteId = F.SiteId, .StyleId = F.StyleId}
                N.SetPropertiesFrom(F)
                For I As Integer = 0 To F.Pts.Count - 1
                    Dim P As Point3d = If(I < Off.Count, Off(I).P0, Off(Off.Count - 1).P1)
                    N.Pts.Add(New Point3d(P.X, P.Y, F.Pts(I).Z + Elv)) : N.IsPI.Add(F.IsPI(I))
                    N.Bulges.Add(If(I < Off.Count AndAlso Off(I).IsArc, Math.Tan(Off(I).Sweep / 4) * Math.Sign(Off(I).Normal.Z), 0.0))
                Next
                Civ.CivilEntity.AddToModel(Document.Database, N)
                Tr.Commit()
            End Using
        End Sub

        Private Shared Function Flatten(ByVal S As Seg) As Seg
            If Not S.IsArc Then Return Seg.Line(New Point3d(S.P0.X, S.P0.Y, 0), New Point3d(S.P1.X, S.P1.Y, 0))
            Return Seg.Arc(New Point3d(S.C.X, S.C.Y, 0), S.R, S.U, S.V, S.Sweep)
        End Function

    End Class

End Namespace
