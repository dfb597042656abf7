' Draws a circular arc that continues from the end of a picked segment, bending left or right,
' with a typed radius and arc length. The user picks the segment's two ends, chooses a direction,
' then gives radius and length. The arc's center is set off square to the segment at its end
' point, and three points on the arc (start, middle, end) go to ExtCurveX, whose solved center,
' radius and azimuths build the Arc added to model space. OSMODE is switched to endpoint snapping
' for the picks and put back to its saved value at the end.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Imports DotNetSupp

Partial Public Module CrvCmdUtils

   Public Sub DirRadLen()

      SetCommandHelp(ActEdt, "")

      ' Saved here and written back after all prompts, whether or not any prompt was cancelled.
      Dim iOsnV = CType(GetSystemVariable("OSMODE"), Short)

      EchoString(ActEdt, "DS> Osnap Temporarily Set to EndPoint ...", True)
      SetSystemVariable("OSMODE", 1)

      Dim OpBegP As New PromptPointOptions(vbCrLf & "DS> Segment Begin Point:")
      Dim ObjBegP As PromptPointResult = ActEdt.GetPoint(OpBegP)
      If ObjBegP.Status = PromptStatus.OK Then
         DrawDot(ActEdt, ObjBegP.Value, 8)

         Dim OpEndP As New PromptPointOptions(vbCrLf & "DS> Segment Ending Point:")
         OpEndP.UseBasePoint = True
         OpEndP.BasePoint = ObjBegP.Value
         Dim ObjEndP As PromptPointResult = ActEdt.GetPoint(OpEndP)
         If ObjEndP.Status = PromptStatus.OK Then
            DrawDot(ActEdt, ObjEndP.Value, 8)
            DrawLine(ActEdt, ObjBegP.Value, ObjEndP.Value, 4)

            Dim oPKO As New PromptKeywordOptions(vbCrLf & "DS> Curve Direction")
            oPKO.Keywords.Add("Left") : oPKO.Keywords.Add("Right")
            Dim oPKR = ActEdt.GetKeywords(oPKO)
            If oPKR.Status = PromptStatus.OK Then

               Dim ODD As New PromptDistanceOptions(vbCrLf & "DS> Radius Distance:")
               Dim ORD = ActEdt.GetDistance(ODD)
               If ORD.Status = PromptStatus.OK Then

                  Dim LDD As New PromptDistanceOptions(vbCrLf & "DS> Arc Length:")
                  Dim LRD = ActEdt.GetDistance(LDD)
                  If LRD.Status = PromptStatus.OK Then

                     ' Arc length over radius gives the swept angle; for example, length 50 on
                     ' radius 100 gives 0.5 rad, about 28.65 degrees.
                     Dim ocAng = LRD.Value / ORD.Value                        ' Radians
                     Dim dcAng = ocAng * 57.29577951308232                    ' Degrees

                     Dim azInp As Double, azCen As Double, azEnd As Double, cntPnt As Point3d
                     ' Right adds 90 degrees to the segment's azimuth to place the center and then
                     ' grows the azimuth around it; Left uses 270 and subtracts. Either way the
                     ' center is square to the segment at its end, so the arc leaves the segment
                     ' along its line.
                     If oPKR.StringResult = "Right" Then

                        cntPnt = PntPolar(ObjEndP.Value, Azimuth(ObjBegP.Value, ObjEndP.Value) + 90.0#, ORD.Value, Double.MinValue)
                        azInp = Azimuth(cntPnt, ObjEndP.Value)

                        ' The middle point sits half the swept angle along, e.g. 14.32 degrees
                        ' past the start for the 28.65-degree arc above; it is the third point
                        ' ExtCurveX needs.
                        azCen = azInp + dcAng / 2.0#
                        azEnd = azInp + dcAng

                     ElseIf oPKR.StringResult = "Left" Then

                        cntPnt = PntPolar(ObjEndP.Value, Azimuth(ObjBegP.Value, ObjEndP.Value) + 270.0#, ORD.Value, Double.MinValue)
                        azInp = Azimuth(cntPnt, ObjEndP.Value)
                        azCen = azInp - dcAng / 2.0#
                        azEnd = azInp - dcAng

                     End If

                     ' The curve starts at the segment's end point, and begPnt, cenPnt and endPnt
                     ' all lie the radius away from cntPnt.
                     Dim begPnt As Point3d = ObjEndP.Value
                     Dim cenPnt As Point3d = PntPolar(cntPnt, azCen, ORD.Value, Double.MinValue)
                     Dim endPnt As Point3d = PntPolar(cntPnt, azEnd, ORD.Value, Double.MinValue)

                     ' Nothing is drawn when CrvSol is false. An Arc always sweeps
                     ' counterclockwise from StartAngle to EndAngle, so a clockwise solution takes
                     ' its end azimuth as the start.
                     Using CrvX As New ExtCurveX(begPnt, cenPnt, endPnt)
                        If CrvX.CrvSol Then
                           Using ocmtran As Transaction = ActDbs.TransactionManager.StartTransaction

                              Dim oBTRmodel As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                              Dim ArcEnt As New Arc : ArcEnt.SetDatabaseDefaults()
                              ArcEnt.Center = CrvX.CenPnt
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
            End If
         End If

         ' Clears the temporary dots and line drawn during the picks; only reached once a begin
         ' point was given.
         DrawClear(ActEdt)
      End If

      SetSystemVariable("OSMODE", iOsnV)

   End Sub

End Module
