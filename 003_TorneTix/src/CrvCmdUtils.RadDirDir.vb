' Draws an arc of given radius from a start point, a direction in to the center, and a direction
' out to the end. The center lies the radius away from the start along the first direction, and
' the end lies the radius away from the center along the second, so both ends sit on the circle.
' The turning order of the three points then decides which end becomes the Arc's start angle.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports DotNetSupp

Partial Public Module CrvCmdUtils

   Public Sub RadDirDir()

      SetCommandHelp(ActEdt, "")

      Dim OpBegP As New PromptPointOptions(vbCrLf & "DS> Beginning Point:")
      Dim ObjBegP As PromptPointResult = ActEdt.GetPoint(OpBegP)
      If ObjBegP.Status <> PromptStatus.OK Then Exit Sub
      DrawDot(ActEdt, ObjBegP.Value, 8)

      Dim ODD As New PromptDistanceOptions(vbCrLf & "DS> Radius Distance:")
      ' Rubber-bands from the start, so the radius can be shown on screen as well as typed.
      ODD.UseBasePoint = True : ODD.BasePoint = ObjBegP.Value
      Dim ORD = ActEdt.GetDistance(ODD)
      If ORD.Status = PromptStatus.OK Then

         Dim DirDD As New PromptAngleOptions(vbCrLf & "DS> Direction In to Radius Point:")
         DirDD.UseBasePoint = True : DirDD.BasePoint = ObjBegP.Value
         Dim DirRD = ActEdt.GetAngle(DirDD)
         If DirRD.Status = PromptStatus.OK Then

            Dim begPnt As Point3d = ObjBegP.Value
            ' GetAngle's result is turned into an azimuth before PntPolar uses it, the same way as
            ' for the out direction below.
            Dim radPnt As Point3d = PntPolar(begPnt, Math2Azimuth(DirRD.Value), ORD.Value, Double.MinValue)
            DrawDot(ActEdt, radPnt, 8) : DrawLine(ActEdt, begPnt, radPnt, 4)

            Dim OutDD As New PromptAngleOptions(vbCrLf & "DS> Direction Out to End Point:")
            OutDD.UseBasePoint = True : OutDD.BasePoint = radPnt
            Dim OutRD = ActEdt.GetAngle(OutDD)
            If OutRD.Status = PromptStatus.OK Then

               Dim endPnt As Point3d = PntPolar(radPnt, Math2Azimuth(OutRD.Value), ORD.Value, Double.MinValue)

               Using ocmtran As Transaction = ActDbs.TransactionManager.StartTransaction

                  Dim oBTRmodel As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                  Using ArcEnt As New Arc : ArcEnt.SetDatabaseDefaults()
                     ArcEnt.Center = radPnt
                     Dim CrvLst As New List(Of Point3d) From {begPnt, endPnt, radPnt}
                     ' Arcs sweep counterclockwise from StartAngle; when begin, end and center are
                     ' not in clockwise order the begin point is the start, otherwise the end
                     ' point is.
                     If Not SupExtPoint3d.Clockwise(CrvLst) Then
                        ArcEnt.StartAngle = AngleMath(radPnt, begPnt)
                        ArcEnt.EndAngle = AngleMath(radPnt, endPnt)
                     Else
                        ArcEnt.StartAngle = AngleMath(radPnt, endPnt)
                        ArcEnt.EndAngle = AngleMath(radPnt, begPnt)
                     End If
                     ArcEnt.Radius = ORD.Value

                     oBTRmodel.AppendEntity(ArcEnt)
                     ocmtran.AddNewlyCreatedDBObject(ArcEnt, True)
                  End Using

                  ocmtran.Commit()

               End Using
            End If
         End If
      End If

      DrawClear(ActEdt)

   End Sub

End Module
