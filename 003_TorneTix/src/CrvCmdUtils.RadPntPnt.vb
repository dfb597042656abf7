' Draws an arc of given radius between two picked end points, read as left and right when facing
' the curve from its center. The chord between the picks and the radius go to ExtCurveX with the
' CR key. On a solution the right pick becomes its begin point and the left pick its end,
' SolvePoints fills in the center and azimuths, and the Arc is added with the typed radius.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Imports DotNetSupp

Partial Public Module CrvCmdUtils

   '*** Draw an arc with known radius and chord ***
   '####################################################

   Public Sub RadPntPnt()

      SetCommandHelp(ActEdt, "")

      EchoString(ActEdt, "DS> Looking at the curve from the radius point ...", True)


      ' get first end point via user input
      Dim OpL1P As New PromptPointOptions(vbCrLf & "DS> Leftmost EndPoint:")
      Dim ObjL1P As PromptPointResult = ActEdt.GetPoint(OpL1P)
      If ObjL1P.Status <> PromptStatus.OK Then Exit Sub
      DrawDot(ActEdt, ObjL1P.Value, 8)

      ' get second end point via user input
      Dim OpL2P As New PromptPointOptions(vbCrLf & "DS> Rightmost EndPoint:")
      Dim ObjL2P As PromptPointResult = ActEdt.GetPoint(OpL2P)
      If ObjL2P.Status = PromptStatus.OK Then
         DrawDot(ActEdt, ObjL2P.Value, 8)

         ' get curve radius distance via user input
         Dim ORD As New PromptDistanceOptions(vbCrLf & "DS> Radius Distance:")
         ' Rubber-bands from the right end, so the radius can be shown by a pick as well as typed.
         ORD.UseBasePoint = True : ORD.BasePoint = ObjL2P.Value
         Dim OSD = ActEdt.GetDistance(ORD)
         If OSD.Status = PromptStatus.OK Then

            Dim Dis12 = Distance(ObjL2P.Value, ObjL1P.Value, False)

            Using curvX As New ExtCurveX("CR", Dis12, OSD.Value)
               If curvX.CrvSol Then

                  ' Set after the chord-and-radius solve. BegAzi becomes StartAngle with no
                  ' clockwise test, and an Arc sweeps counterclockwise from StartAngle, so the
                  ' pick order alone decides which way the arc runs.
                  curvX.BegPnt = ObjL2P.Value
                  curvX.EndPnt = ObjL1P.Value
                  curvX.SolvePoints()

                  Using ocmtran As Transaction = ActDbs.TransactionManager.StartTransaction

                     Dim oBTRmodel As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                     Using ArcEnt As New Arc : ArcEnt.SetDatabaseDefaults()
                        ArcEnt.Center = curvX.CenPnt
                        ArcEnt.StartAngle = Azimuth2Math(curvX.BegAzi)
                        ArcEnt.EndAngle = Azimuth2Math(curvX.EndAzi)
                        ArcEnt.Radius = OSD.Value
                        oBTRmodel.AppendEntity(ArcEnt)
                        ocmtran.AddNewlyCreatedDBObject(ArcEnt, True)
                     End Using

                     ocmtran.Commit()

                  End Using
               End If
            End Using
         End If
      End If

      DrawClear(ActEdt)

   End Sub

End Module
