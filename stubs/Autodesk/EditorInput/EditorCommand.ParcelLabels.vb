' Stand-in for the host's .NET API (Autodesk.AutoCAD.EditorInput): _ADDPARCELSEGMENTLABELS and _EditTagNumbers run through Editor.Command.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Civ = Autodesk.Civil.DatabaseServices

Namespace Autodesk.AutoCAD.EditorInput

    Partial Public Class Editor

        ''' <summary>
        ''' ADDPARCELSEGMENTLABELS: answers in pairs, a point inside a parcel then "_CLockwise" or "_COunterclockwise"; an empty
        ''' string ends. Each parcel (the smallest whose outline holds the point) gets one general segment label per segment, at
        ''' its middle, made in the direction asked; each new label takes the next tag ("L" lines, "C" arcs): the highest of its
        ''' letter plus the renumbering increment, or the renumbering starting number where there is none.
        ''' </summary>
        Private Sub AddParcelSegmentLabels(ByVal Args As List(Of Object))
            Dim Db As Database = Document.Database
            Dim Idx As Integer = 0
            Using Tr As Transaction = Db.TransactionManager.StartTransaction()
                While Idx < Args.Count AndAlso Not (TypeOf Args(Idx) Is String AndAlso Convert.ToString(Args(Idx)) = "")
                    If Not TypeOf Args(Idx) Is Point3d OrElse Idx + 1 >= Args.Count Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "ADDPARCELSEGMENTLABELS: answers the stand-in does not take")
                    Dim Pnt As Point3d = CType(Args(Idx), Point3d)
                    Dim Dir As String = Convert.ToString(Args(Idx + 1)).TrimStart("_"c).ToUpperInvariant()
                    Idx += 2
                    Dim Par As Civ.Parcel = Nothing
                    For Each Pid As ObjectId In Civ.CivilEntity.IdsOf(Of Civ.Parcel)(Db, Function(P) Not P.IsErased AndAlso Inside(P.Pts, Pnt))
                        Dim Cnd As Civ.Parcel = CType(Tr.GetObject(Pid, OpenMode.ForRead), Civ.Parcel)
                        If Par Is Nothing OrElse Cnd.Area < Par.Area Then Par = Cnd
                    Next
                    If Par Is Nothing Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "ADDPARCELSEGMENTLABELS: no parcel at the point")
                    Dim Segs As List(Of Seg) = Par.Segs()
                    ' The outline runs counter-clockwise when its signed area is positive; the other way round it is walked backwards.
                    Dim Sgn As Double = 0
                    For I As Integer = 0 To Par.Pts.Count - 1
                        Dim A As Point2d = Par.Pts(I), B As Point2d = Par.Pts((I + 1) Mod Par.Pts.Count)
                        Sgn += A.X * B.Y - B.X * A.Y
                    Next
                    If (Sgn > 0) <> Dir.StartsWith("CO") Then Segs.Reverse()
                    For Each S As Seg In Segs
                        Dim Lbl As New Civ.GeneralSegmentLabel() With {.FeatureId = Par.ObjectId, .Anchor = S.PointAt(0.5)}
                        Lbl.TagText = NextTag(Db, If(S.IsArc, "C", "L"))
                        Civ.CivilEntity.AddToModel(Db, Lbl)
                    Next
                End While
                Tr.Commit()
            End Using
        End Sub

        ''' <summary>
        ''' EditTagNumbers: answers are the labels to renumber, an empty string ends. Each keeps its letter and takes, in the order
        ''' given, the renumbering starting number of its kind (lines or curves), then that plus the increment, and so on.
        ''' </summary>
        Private Sub EditTagNumbers(ByVal Args As List(Of Object))
            Dim Db As Database = Document.Database
            Dim Ren As Autodesk.Civil.Settings.SettingsRenumbering = CivilDocument.GetCivilDocument(Db).Settings.TagSettings.Renumbering
            Dim NxtLin As Integer = Ren.LinesStartingNumber, NxtCrv As Integer = Ren.CurvesStartingNumber
            Using Tr As Transaction = Db.TransactionManager.StartTransaction()
                For Each Arg As Object In Args
                    If TypeOf Arg Is String AndAlso Convert.ToString(Arg) = "" Then Exit For
                    If Not TypeOf Arg Is ObjectId Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "EditTagNumbers: answers the stand-in does not take")
                    Dim Lbl As Civ.GeneralSegmentLabel = TryCast(Tr.GetObject(CType(Arg, ObjectId), OpenMode.ForWrite), Civ.GeneralSegmentLabel)
                    If Lbl Is Nothing Then Continue For
                    If Lbl.TagText.StartsWith("C") Then
                        Lbl.TagText = "C" & NxtCrv : NxtCrv += Ren.Increment
                    Else
                        Lbl.TagText = "L" & NxtLin : NxtLin += Ren.Increment
                    End If
                Next
                Tr.Commit()
            End Using
        End Sub

        ''' <summary>The next tag of a letter in Db: after the highest one in use, else the renumbering starting number.</summary>
        Private Shared Function NextTag(ByVal Db As Database, ByVal Letter As String) As String
            Dim Ren As Autodesk.Civil.Settings.SettingsRenumbering = CivilDocument.GetCivilDocument(Db).Settings.TagSettings.Renumbering
            Dim Top As Integer? = Nothing
            For Each L As Civ.GeneralSegmentLabel In Db.AllObjects().OfType(Of Civ.GeneralSegmentLabel)()
                Dim N As Integer
                If Not L.IsErased AndAlso L.TagText.StartsWith(Letter) AndAlso Integer.TryParse(L.TagText.Substring(1), N) Then Top = Math.Max(If(Top, N), N)
            Next
            Return Letter & If(Top.HasValue, Top.Value + Ren.Increment, If(Letter = "C", Ren.CurvesStartingNumber, Ren.LinesStartingNumber))
        End Function

        ''' <summary>Whether the point lies inside the outline through the points (arcs by their chords).</summary>
        Private Shared Function Inside(ByVal Pts As IList(Of Point2d), ByVal Pnt As Point3d) As Boolean
            Dim Res As Boolean = False
            For I As Integer = 0 To Pts.Count - 1
                Dim A As Point2d = Pts(I), B As Point2d = Pts((I + 1) Mod Pts.Count)
                If (A.Y > Pnt.Y) <> (B.Y > Pnt.Y) AndAlso Pnt.X < A.X + (Pnt.Y - A.Y) * (B.X - A.X) / (B.Y - A.Y) Then Res = Not Res
            Next
            Return Res
        End Function

    End Class

End Namespace
