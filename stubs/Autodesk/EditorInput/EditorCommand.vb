' Stand-in for the host's .NET API (Autodesk.AutoCAD.EditorInput): Editor.Command, the host's own commands run from code; of them the stand-in has FILLET here, -LANDXMLIN (EditorCommand.LandXmlIn.vb), ARC/LINE/ERASE (EditorCommand.ArcLineErase.vb), the two parcel label commands (EditorCommand.ParcelLabels.vb) and the feature line commands JOINFEATURES/OFFSETFEATURE (EditorCommand.FeatureLines.vb).
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.EditorInput

    Partial Public Class Editor

        ''' <summary>
        ''' Runs one of the host's commands with its answers given in order (strings, numbers, points, object ids). The stand-in
        ''' knows FILLET (radius FILLETRAD): "_P" and a lightweight polyline rounds each corner between two straight segments long
        ''' enough for it; two lines are trimmed (or extended) to the arc, which is appended to model space. Any other command, or
        ''' objects it can't fillet, raise the host's error.
        ''' </summary>
        Public Sub Command(ParamArray Parameter As Object())
            Dim Args As New List(Of Object)(If(Parameter, New Object() {}))
            Dim Nam As String = If(Args.Count > 0, Convert.ToString(Args(0)), "").TrimStart("_"c, "."c).ToUpperInvariant()
            Args.RemoveAt(0)
            HostIOWrite("[Command] " & Nam)
            Select Case Nam
                Case "FILLET"
                    Dim Rad As Double = Convert.ToDouble(Application.GetSystemVariable("FILLETRAD"))
                    If Args.Count = 2 AndAlso TypeOf Args(0) Is String AndAlso Convert.ToString(Args(0)).TrimStart("_"c).ToUpperInvariant() = "P" AndAlso TypeOf Args(1) Is ObjectId Then
                        FilletPolyline(CType(Args(1), ObjectId), Rad)
                    ElseIf Args.Count = 2 AndAlso TypeOf Args(0) Is ObjectId AndAlso TypeOf Args(1) Is ObjectId Then
                        FilletLines(CType(Args(0), ObjectId), CType(Args(1), ObjectId), Rad)
                    Else
                        Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "FILLET: answers the stand-in does not take")
                    End If
                Case "-LANDXMLIN"
                    LandXmlIn(Args)
                Case "ADDPARCELSEGMENTLABELS" : AddParcelSegmentLabels(Args)
                Case "EDITTAGNUMBERS" : EditTagNumbers(Args)
                Case "ARC" : CmdArc(Args)
                Case "LINE" : CmdLine(Args)
                Case "ERASE" : CmdErase(Args)
                Case "JOINFEATURES" : JoinFeatures(Args)
                Case "OFFSETFEATURE" : OffsetFeature(Args)
                Case Else
                    Throw New Runtime.Exception(Runtime.ErrorStatus.NotApplicable, "command " & Nam & " is not in the stand-in")
            End Select
        End Sub

        Private Shared Sub HostIOWrite(ByVal Text As String)
            Autodesk.StandIn.HostIO.Output.WriteLine(Text)
        End Sub

        ''' <summary>The corner at I between the legs toward A and toward B rounded with radius Rad: the two tangent points,
        ''' the centre and the bulge of the arc from the first to the second (positive counter-clockwise). False when the legs are
        ''' in line or too short.</summary>
        Private Shared Function Corner(ByVal A As Point2d, ByVal I As Point2d, ByVal B As Point2d, ByVal Rad As Double,
                                       ByRef T1 As Point2d, ByRef T2 As Point2d, ByRef Ctr As Point2d, ByRef Blg As Double) As Boolean
            Dim U1 As Vector2d = A - I, U2 As Vector2d = B - I
            If U1.Length = 0 OrElse U2.Length = 0 Then Return False
            Dim L1 As Double = U1.Length, L2 As Double = U2.Length
            U1 = U1.GetNormal() : U2 = U2.GetNormal()
            Dim Ang As Double = Math.Acos(Math.Max(-1.0, Math.Min(1.0, U1.DotProduct(U2))))
            If Ang < 0.000000001 OrElse Math.PI - Ang < 0.000000001 Then Return False
            Dim Tan As Double = Rad / Math.Tan(Ang / 2)
            If Tan > L1 + 0.000000001 OrElse Tan > L2 + 0.000000001 Then Return False
            T1 = I + U1 * Tan : T2 = I + U2 * Tan
            Ctr = I + (U1 + U2).GetNormal() * (Rad / Math.Sin(Ang / 2))
            ' Coming in along -U1 and leaving along U2: a left turn is a counter-clockwise arc.
            Dim Turn As Double = (-U1.X) * U2.Y - (-U1.Y) * U2.X
            Blg = Math.Tan((Math.PI - Ang) / 4) * Math.Sign(Turn)
            Return True
        End Function

        Private Sub FilletPolyline(ByVal Oid As ObjectId, ByVal Rad As Double)
            Using Tr As Transaction = Document.Database.TransactionManager.StartTransaction()
                Dim Pl As Polyline = TryCast(Tr.GetObject(Oid, OpenMode.ForWrite), Polyline)
                If Pl Is Nothing Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "FILLET Polyline: not a polyline")
                Dim Cnt As Integer = Pl.NumberOfVertices
                Dim Pts As New List(Of Point2d), Blgs As New List(Of Double)
                For Idx As Integer = 0 To Cnt - 1
                    Pts.Add(Pl.GetPoint2dAt(Idx)) : Blgs.Add(Pl.GetBulgeAt(Idx))
                Next
                Dim NewPts As New List(Of Point2d), NewBlg As New List(Of Double)
                Dim Done As Integer = 0
                For Idx As Integer = 0 To Cnt - 1
                    Dim HasPrev As Boolean = Idx > 0 OrElse Pl.Closed
                    Dim HasNext As Boolean = Idx < Cnt - 1 OrElse Pl.Closed
                    Dim Prv As Integer = (Idx - 1 + Cnt) Mod Cnt, Nxt As Integer = (Idx + 1) Mod Cnt
                    Dim T1, T2, Ctr As Point2d, Blg As Double
                    If Rad > 0 AndAlso HasPrev AndAlso HasNext AndAlso Blgs(Prv) = 0 AndAlso Blgs(Idx) = 0 AndAlso
                       Corner(Pts(Prv), Pts(Idx), Pts(Nxt), Rad, T1, T2, Ctr, Blg) Then
                        NewPts.Add(T1) : NewBlg.Add(Blg)
                        NewPts.Add(T2) : NewBlg.Add(0)
                        Done += 1
                    Else
                        NewPts.Add(Pts(Idx)) : NewBlg.Add(Blgs(Idx))
                    End If
                Next
                For Idx As Integer = Cnt - 1 To 0 Step -1
                    Pl.RemoveVertexAt(Idx)
                Next
                For Idx As Integer = 0 To NewPts.Count - 1
                    Pl.AddVertexAt(Idx, NewPts(Idx), NewBlg(Idx), 0, 0)
                Next
                Tr.Commit()
                HostIOWrite(Done & " lines were filleted")
            End Using
        End Sub

        Private Sub FilletLines(ByVal Id1 As ObjectId, ByVal Id2 As ObjectId, ByVal Rad As Double)
            Using Tr As Transaction = Document.Database.TransactionManager.StartTransaction()
                Dim L1 As Line = TryCast(Tr.GetObject(Id1, OpenMode.ForWrite), Line)
                Dim L2 As Line = TryCast(Tr.GetObject(Id2, OpenMode.ForWrite), Line)
                If L1 Is Nothing OrElse L2 Is Nothing Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "FILLET: not two lines")
                Dim S1 As New Point2d(L1.StartPoint.X, L1.StartPoint.Y), E1 As New Point2d(L1.EndPoint.X, L1.EndPoint.Y)
                Dim S2 As New Point2d(L2.StartPoint.X, L2.StartPoint.Y), E2 As New Point2d(L2.EndPoint.X, L2.EndPoint.Y)
                ' The corner: where the two lines (extended) meet.
                Dim D1 As Vector2d = E1 - S1, D2 As Vector2d = E2 - S2
                Dim Den As Double = D1.X * D2.Y - D1.Y * D2.X
                If Math.Abs(Den) < 0.000000001 Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "FILLET: parallel lines")
                Dim Par As Double = ((S2.X - S1.X) * D2.Y - (S2.Y - S1.Y) * D2.X) / Den
                Dim I As Point2d = S1 + D1 * Par
                ' Each line keeps its end away from the corner.
                Dim Far1 As Boolean = S1.GetDistanceTo(I) < E1.GetDistanceTo(I)
                Dim Far2 As Boolean = S2.GetDistanceTo(I) < E2.GetDistanceTo(I)
                Dim A As Point2d = If(Far1, E1, S1), B As Point2d = If(Far2, E2, S2)
                Dim T1, T2, Ctr As Point2d, Blg As Double
                If Rad <= 0 Then
                    T1 = I : T2 = I
                ElseIf Not Corner(A, I, B, Rad, T1, T2, Ctr, Blg) Then
                    Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "FILLET: radius too large")
                End If
                Dim Z1 As Double = L1.StartPoint.Z, Z2 As Double = L2.StartPoint.Z
                If Far1 Then L1.StartPoint = New Point3d(T1.X, T1.Y, Z1) Else L1.EndPoint = New Point3d(T1.X, T1.Y, Z1)
                If Far2 Then L2.StartPoint = New Point3d(T2.X, T2.Y, Z2) Else L2.EndPoint = New Point3d(T2.X, T2.Y, Z2)
                If Rad > 0 Then
                    Dim A1 As Double = Math.Atan2(T1.Y - Ctr.Y, T1.X - Ctr.X), A2 As Double = Math.Atan2(T2.Y - Ctr.Y, T2.X - Ctr.X)
                    ' An arc runs counter-clockwise from its start angle: from T1 when the turn is to the left, else from T2.
                    If Blg < 0 Then
                        Dim Tmp As Double = A1 : A1 = A2 : A2 = Tmp
                    End If
                    If A1 < 0 Then A1 += 2 * Math.PI
                    If A2 < 0 Then A2 += 2 * Math.PI
                    Dim Arc As New Arc(New Point3d(Ctr.X, Ctr.Y, Z1), Rad, A1, A2)
                    Arc.SetPropertiesFrom(L1)
                    Dim Spc As BlockTableRecord = CType(Tr.GetObject(L1.OwnerId, OpenMode.ForWrite), BlockTableRecord)
                    Spc.AppendEntity(Arc)
                    Tr.AddNewlyCreatedDBObject(Arc, True)
                End If
                Tr.Commit()
            End Using
        End Sub

    End Class

End Namespace
