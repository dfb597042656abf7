' Stand-in for the host's .NET API (Autodesk.AutoCAD.EditorInput): ARC, LINE and ERASE run through Editor.Command.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.EditorInput

    Partial Public Class Editor

        ' The end and the direction there of the last line or arc LINE or ARC drew: where Enter at their first prompt goes on from.
        Private Shared LastSegEnd As Point3d, LastSegDir As Vector3d, HasLastSeg As Boolean

        ''' <summary>The next answer as a point: a given point or typed x,y[,z]; once the given answers run out, read from the
        ''' command line. False for Enter (empty text), Cancel or an answer that is no point.</summary>
        Private Shared Function NextPoint(ByVal Args As List(Of Object), ByRef Idx As Integer, ByVal Prompt As String, ByRef Pnt As Point3d) As Boolean
            Dim Ans As Object
            If Idx < Args.Count Then
                Ans = Args(Idx) : Idx += 1
            Else
                Ans = ReadLine(Prompt)
                If Ans Is Nothing Then Return False
            End If
            If TypeOf Ans Is Point3d Then Pnt = CType(Ans, Point3d) : Return True
            If TypeOf Ans Is Point2d Then Pnt = New Point3d(CType(Ans, Point2d).X, CType(Ans, Point2d).Y, 0) : Return True
            Dim Txt As String = Convert.ToString(Ans).Trim()
            If Txt = "" Then Return False
            Return TryPoint(Txt, True, LastSegEnd, Pnt)
        End Function

        Private Function AppendToSpace(ByVal Ent As Entity) As ObjectId
            Using Tr As Transaction = Document.Database.TransactionManager.StartTransaction()
                Dim Spc As BlockTableRecord = CType(Tr.GetObject(Document.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                Ent.SetDatabaseDefaults(Document.Database)
                Dim Oid As ObjectId = Spc.AppendEntity(Ent)
                Tr.AddNewlyCreatedDBObject(Ent, True)
                Tr.Commit()
                Return Oid
            End Using
        End Function

        ''' <summary>LINE: segments between the points given (then typed), until Enter. Enter at the first point goes on from the
        ''' end of the last line or arc; after an arc the first segment runs along its tangent for the length typed.</summary>
        Private Sub CmdLine(ByVal Args As List(Of Object))
            Dim Idx As Integer = 0
            Dim Beg As Point3d
            If Not NextPoint(Args, Idx, "Specify first point: ", Beg) Then
                If Not HasLastSeg Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "LINE: no line or arc to continue")
                Beg = LastSegEnd
                If LastSegIsArc Then
                    Dim Len As Double
                    Dim Ans As Object = If(Idx < Args.Count, Args(Idx), ReadLine("Length of line: "))
                    Idx += 1
                    If Ans Is Nothing OrElse Not Double.TryParse(Convert.ToString(Ans, Globalization.CultureInfo.InvariantCulture), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Len) Then Return
                    Dim Fin As Point3d = Beg + LastSegDir * Len
                    AddLine(Beg, Fin)
                    Beg = Fin
                End If
            End If
            Dim Nxt As Point3d
            Do While NextPoint(Args, Idx, "Specify next point or [Undo]: ", Nxt)
                AddLine(Beg, Nxt)
                Beg = Nxt
            Loop
        End Sub

        Private Shared LastSegIsArc As Boolean

        Private Sub AddLine(ByVal Beg As Point3d, ByVal Fin As Point3d)
            If Beg.IsEqualTo(Fin) Then Return
            AppendToSpace(New Line(Beg, Fin))
            LastSegEnd = Fin : LastSegDir = (Fin - Beg).GetNormal() : HasLastSeg = True : LastSegIsArc = False
            Application.SysVars("LASTPOINT") = Fin
        End Sub

        ''' <summary>ARC: through start, second and end point; or, Enter at the start point, from the end of the last line or arc
        ''' along its direction to the end point given (then typed).</summary>
        Private Sub CmdArc(ByVal Args As List(Of Object))
            Dim Idx As Integer = 0
            Dim Beg, Fin As Point3d, Ctr As Point2d, Ccw As Boolean
            If NextPoint(Args, Idx, "Specify start point of arc or [Center]: ", Beg) Then
                Dim Mid As Point3d
                If Not NextPoint(Args, Idx, "Specify second point of arc or [Center/End]: ", Mid) Then Return
                If Not NextPoint(Args, Idx, "Specify end point of arc: ", Fin) Then Return
                Dim Ax As Double = Beg.X, Ay As Double = Beg.Y, Bx As Double = Mid.X, By As Double = Mid.Y, Cx As Double = Fin.X, Cy As Double = Fin.Y
                Dim Den As Double = 2 * (Ax * (By - Cy) + Bx * (Cy - Ay) + Cx * (Ay - By))
                If Math.Abs(Den) < 0.000000001 Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "ARC: the three points are in line")
                Dim A2 As Double = Ax * Ax + Ay * Ay, B2 As Double = Bx * Bx + By * By, C2 As Double = Cx * Cx + Cy * Cy
                Ctr = New Point2d((A2 * (By - Cy) + B2 * (Cy - Ay) + C2 * (Ay - By)) / Den, (A2 * (Cx - Bx) + B2 * (Ax - Cx) + C2 * (Bx - Ax)) / Den)
                Ccw = (Bx - Ax) * (Cy - By) - (By - Ay) * (Cx - Bx) > 0
            Else
                If Not HasLastSeg Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "ARC: no line or arc to continue")
                Beg = LastSegEnd
                If Not NextPoint(Args, Idx, "Specify end point of arc: ", Fin) Then Return
                ' The centre lies on the normal to the start direction, as far from the start as from the end.
                Dim Nrm As New Vector2d(-LastSegDir.Y, LastSegDir.X)
                Dim Chd As New Vector2d(Fin.X - Beg.X, Fin.Y - Beg.Y)
                Dim Dot As Double = Nrm.X * Chd.X + Nrm.Y * Chd.Y
                If Math.Abs(Dot) < 0.000000001 Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "ARC: the end point is in line with the start direction")
                Dim Off As Double = (Chd.X * Chd.X + Chd.Y * Chd.Y) / (2 * Dot)
                Ctr = New Point2d(Beg.X + Nrm.X * Off, Beg.Y + Nrm.Y * Off)
                Ccw = Off > 0
            End If
            Dim Rad As Double = Ctr.GetDistanceTo(New Point2d(Beg.X, Beg.Y))
            Dim AngBeg As Double = Math.Atan2(Beg.Y - Ctr.Y, Beg.X - Ctr.X), AngFin As Double = Math.Atan2(Fin.Y - Ctr.Y, Fin.X - Ctr.X)
            ' An arc runs counter-clockwise from its start angle.
            Dim Ent As Arc = If(Ccw, New Arc(New Point3d(Ctr.X, Ctr.Y, Beg.Z), Rad, Norm(AngBeg), Norm(AngFin)),
                                     New Arc(New Point3d(Ctr.X, Ctr.Y, Beg.Z), Rad, Norm(AngFin), Norm(AngBeg)))
            AppendToSpace(Ent)
            Dim Rdl As New Vector3d(Fin.X - Ctr.X, Fin.Y - Ctr.Y, 0)
            LastSegEnd = Fin : LastSegDir = If(Ccw, New Vector3d(-Rdl.Y, Rdl.X, 0), New Vector3d(Rdl.Y, -Rdl.X, 0)).GetNormal()
            HasLastSeg = True : LastSegIsArc = True
            Application.SysVars("LASTPOINT") = Fin
        End Sub

        Private Shared Function Norm(ByVal Ang As Double) As Double
            Return If(Ang < 0, Ang + 2 * Math.PI, Ang)
        End Function

        ''' <summary>ERASE: the objects given (ids, "L" for the last object drawn in the current space) until Enter.</summary>
        Private Sub CmdErase(ByVal Args As List(Of Object))
            Dim Ids As New List(Of ObjectId)
            Using Tr As Transaction = Document.Database.TransactionManager.StartTransaction()
                For Each Ans As Object In Args
                    If TypeOf Ans Is ObjectId Then
                        Ids.Add(CType(Ans, ObjectId))
                    ElseIf Convert.ToString(Ans).Trim() = "" Then
                        Exit For
                    ElseIf Convert.ToString(Ans).Trim().TrimStart("_"c).ToUpperInvariant() = "L" Then
                        Dim Spc As BlockTableRecord = CType(Tr.GetObject(Document.Database.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
                        Dim Lst As ObjectId = ObjectId.Null
                        For Each Oid As ObjectId In Spc
                            If Not Oid.IsErased Then Lst = Oid
                        Next
                        If Not Lst.IsNull Then Ids.Add(Lst)
                    Else
                        Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "ERASE: answers the stand-in does not take")
                    End If
                Next
                For Each Oid As ObjectId In Ids.Distinct()
                    If Not Oid.IsErased Then Tr.GetObject(Oid, OpenMode.ForWrite).Erase()
                Next
                Tr.Commit()
            End Using
        End Sub

    End Class

End Namespace
