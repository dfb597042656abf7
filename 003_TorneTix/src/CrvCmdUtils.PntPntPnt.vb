' Draws a circular arc through three picked points: beginning, intermediate and ending. Each pick
' after the first rubber-bands from the previous point and leaves a temporary dot. The three
' points go to ExtCurveX, whose center, radius and begin and end azimuths become an Arc in model
' space when it reports a solution.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports DotNetSupp

Partial Public Module CrvCmdUtils

   '*** Draw circular arc from three points

   Public Sub PntPntPnt()

      SetCommandHelp(ActEdt, "")

      Dim OpBegP As New PromptPointOptions(vbCrLf & "DS> Beginning Point:")
      Dim ObjBegP As PromptPointResult = ActEdt.GetPoint(OpBegP)
      If ObjBegP.Status <> PromptStatus.OK Then Exit Sub
      DrawDot(ActEdt, ObjBegP.Value, 8)

      Dim OpIntP As New PromptPointOptions(vbCrLf & "DS> Intermediate Point:")
      OpIntP.UseBasePoint = True
      OpIntP.BasePoint = ObjBegP.Value
      Dim ObjIntP As PromptPointResult = ActEdt.GetPoint(OpIntP)
      If ObjIntP.Status = PromptStatus.OK Then
         DrawDot(ActEdt, ObjIntP.Value, 8)
         DrawLine(ActEdt, ObjBegP.Value, ObjIntP.Value, 4)

         Dim OpEndP As New PromptPointOptions(vbCrLf & "DS> Ending Point:")
         OpEndP.UseBasePoint = True
         OpEndP.BasePoint = ObjIntP.Value
         Dim ObjEndP As PromptPointResult = ActEdt.GetPoint(OpEndP)
         If ObjEndP.Status = PromptStatus.OK Then
            DrawDot(ActEdt, ObjEndP.Value, 8)

            ' When CrvSol is false no Arc is added and the command only clears its markers.
            Using CrvX As New ExtCurveX(ObjBegP.Value, ObjIntP.Value, ObjEndP.Value)
               If CrvX.CrvSol Then

                  Using ocmtran As Transaction = ActDbs.TransactionManager.StartTransaction

                     Dim oBTRmodel As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                     Dim ArcEnt As New Arc : ArcEnt.SetDatabaseDefaults()
                     ArcEnt.Center = CrvX.CenPnt
                     ' Arcs sweep counterclockwise from StartAngle, so for a clockwise solution
                     ' the end azimuth is used as the start to cover the same stretch of circle.
                     If CrvX.ClkWis Then
                        ArcEnt.StartAngle = Azimuth2Math(CrvX.EndAzi)
                        ArcEnt.EndAngle = Azimuth2Math(CrvX.BegAzi)
                     Else
                        ArcEnt.StartAngle = Azimuth2Math(CrvX.BegAzi)
                        ArcEnt.EndAngle = Azimuth2Math(CrvX.EndAzi)
                     End If
                     ArcEnt.Radius = CrvX.Radius

                     oBTRmodel.AppendEntity(ArcEnt)
                     ocmtran.AddNewlyCreatedDBObject(ArcEnt, True)

                     ocmtran.Commit()

                  End Using
               End If
            End Using
         End If
      End If

      ' Runs whenever a beginning point was picked, even after a later cancel.
      DrawClear(ActEdt)

   End Sub
   
End Module
