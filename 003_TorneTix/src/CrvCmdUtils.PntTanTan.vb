' Draws a circular arc through a picked point and tangent to two picked segments. Each segment is
' reduced to its end near the pick and a far point, and the two segments' lines are crossed to get
' a vertex. A trial circle centered on the angle bisector and touching the second segment is then
' scaled from the vertex. The line from the vertex through the picked point cuts the trial circle
' twice, and each cut yields a scaled center, a tangent point and a second end, giving two
' candidate arcs. The candidate whose end lies nearer the first segment's pick is added to model
' space.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports DotNetSupp

Partial Public Module CrvCmdUtils

   '*** Draw a circular arc from a point "tangent to two segments" ***

   Public Sub PntTanTan()

      SetCommandHelp(ActEdt, "")

      Dim tanPnt = ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> Pass Through Point:"))
      If tanPnt.Status <> PromptStatus.OK Then Exit Sub
      DrawDot(ActEdt, tanPnt.Value, 8) : DoEvents()

      Dim OpEnt1 As New PromptEntityOptions(vbLf & "DS> 1st Segment Near Tangent: ")
      OpEnt1.SetRejectMessage(vbLf & "DS> Selection Error !")
      Dim onEnt1 = ActEdt.GetEntity(OpEnt1)
      If onEnt1.Status = PromptStatus.OK Then
         DrawTriangle(ActEdt, onEnt1.PickedPoint, 8) : DoEvents()

         Dim OpEnt2 As New PromptEntityOptions(vbLf & "DS> 2nd Segment Near Tangent: ")
         OpEnt2.SetRejectMessage(vbLf & "DS> Selection Error !")
         Dim onEnt2 = ActEdt.GetEntity(OpEnt2)
         If onEnt2.Status = PromptStatus.OK Then
            DrawTriangle(ActEdt, onEnt2.PickedPoint, 8) : DoEvents()

            Dim Pnt1P As Point3d = tanPnt.Value
            ' Near snaps put the picks on each segment; end and mid snaps from those points then
            ' give the segment's end near the pick and its midpoint.
            Dim onP1N As Point3d = GetOsnap(ActEdt, onEnt1.PickedPoint, "_nea", True)
            Dim onP2N As Point3d = GetOsnap(ActEdt, onEnt2.PickedPoint, "_nea", True)
            Dim Pnt1E As Point3d = GetOsnap(ActEdt, onP1N, "_mid", True)
            Dim onP1E As Point3d = GetOsnap(ActEdt, onP1N, "_end", True)
            ' Going from the end through the midpoint for twice their distance reaches the
            ' opposite end, so onP1E to onP1A spans the whole segment.
            Dim onP1A As Point3d = PntPolar(onP1E, Azimuth(onP1E, Pnt1E), Distance(onP1E, Pnt1E, False) * 2, Double.MinValue)
            Pnt1E = GetOsnap(ActEdt, onP2N, "_mid", True)
            Dim onP2E As Point3d = GetOsnap(ActEdt, onP2N, "_end", True)
            Dim onP2A As Point3d = PntPolar(onP2E, Azimuth(onP2E, Pnt1E), Distance(onP2E, Pnt1E, False) * 2, Double.MinValue)

            Dim Cen1C As Point3d                                        ' get center point of new arc
            Dim Pnt1D As Point3d

            ' The two segments' lines are crossed to give the vertex Cen1C; a return of 0 takes
            ' the branch below instead.
            Dim iRet As Integer = PntIntDirDir(onP1E, onP1A, onP2E, onP2A, Cen1C)

            If iRet = 0 Then
               ' If the second segment points more than 1 degree away from the first it is
               ' reversed; the vertex is then the midpoint of the far ends and Pnt1D the midpoint
               ' of the near ends.
               If AngleInt(onP1E, onP1A, onP1E + (onP2A - onP2E)) > 1.0# Then SwapWith(onP2E, onP2A)
               Cen1C = HalfWayTo(onP1A, onP2A)
               '  test for tangent case or pnt exteded out of range
               Pnt1D = HalfWayTo(onP1E, onP2E)
            Else
               ' Each segment is turned to point toward the vertex, within a 1 degree tolerance; a
               ' segment whose picked end is the vertex itself, or lies across the vertex from the pick,
               ' is turned to start at its far end.
               If onP1E.IsEqualTo(Cen1C) OrElse AngleInt(onP1E, onP1A, Cen1C) > 1.0# OrElse Distance(onP1E, onP1N, False) > Distance(onP1E, Cen1C, False) Then SwapWith(onP1E, onP1A)
               If onP2E.IsEqualTo(Cen1C) OrElse AngleInt(onP2E, onP2A, Cen1C) > 1.0# OrElse Distance(onP2E, onP2N, False) > Distance(onP2E, Cen1C, False) Then SwapWith(onP2E, onP2A)
               ' Ang1T is the angle at the vertex between the segments; the turn-order test then
               ' swaps the segments as whole sets so they always lie in the same order around the
               ' vertex.
               Dim Ang1T As Double = AngleInt(Cen1C, onP1E, onP2E)
               Dim cenLst As New List(Of Point3d) From {Cen1C, onP1E, onP2E}
               Dim Clckws As Boolean = SupExtPoint3d.Clockwise(cenLst)
               If Not Clckws Then
                  SwapWith(onP1E, onP2E) : SwapWith(onP1A, onP2A) : SwapWith(onP1N, onP2N)
               End If
               ' Pnt1D is the trial center on the bisector, one sixth of the vertex-to-point
               ' distance out; that distance only sets the trial circle's size.
               Pnt1D = PntPolar(Cen1C, Azimuth(Cen1C, onP1E) + Ang1T / 2.0#, Distance(Cen1C, Pnt1P, False) / 6.0#, Double.MinValue)
            End If

            ' A 4.99-long step square to the second segment gives a direction; crossing it with
            ' that segment's line drops Pnt1D onto it, so Pnt1D to onP2C is the trial radius.
            Pnt1E = PntPolar(Pnt1D, Azimuth(Cen1C, onP2E) - 90.0#, 4.99, Double.MinValue)
            Dim onP2C As Point3d
            PntIntDirDir(onP2E, Cen1C, Pnt1D, Pnt1E, onP2C)                      ' get ending ctl point

            ' Find tangents out of Pnt1P
            Dim onT1A As Point3d, onT2A As Point3d
            ' The trial circle cuts the line from the vertex through Pnt1P; only a return of 2
            ' gives arcs, anything else shows the message below.
            iRet = PntIntDirDis(Cen1C, Pnt1P, Pnt1D, Distance(Pnt1D, onP2C, False), onT1A, onT2A)

            If iRet = 2 Then

               ' Compute point swinged to Pnt1D
               Dim onT1B As Point3d                                                            ' First tangent point
               ' A line through Pnt1P parallel to cut-to-trial-center meets the bisector at the
               ' scaled center onT1B, so the scaled circle passes through Pnt1P; dropping square
               ' onto the second segment then gives the tangent point onT1C.
               Pnt1E = PntPolar(Pnt1P, Azimuth(onT1A, Pnt1D), 4.99, Double.MinValue)            ' First line
               PntIntDirDir(Pnt1P, Pnt1E, Cen1C, Pnt1D, onT1B)                                 ' Add intersection
               Pnt1E = PntPolar(onT1B, Azimuth(Pnt1D, onP2C), 4.99, Double.MinValue)            ' Second line
               Dim onT1C As Point3d
               PntIntDirDir(onT1B, Pnt1E, onP2E, onP2A, onT1C)                                 ' Ending point

               ' Create first arc
               Dim Arc1A As Point3d = PntPolar(onT1B, Azimuth(Pnt1D, Cen1C) + AngleInt(onT1B, onT1C, Cen1C), Distance(onT1B, onT1C, False), Double.MinValue)

               ' Compute point swinged to Pnt1D
               Dim onT1D As Point3d                                                            ' First tangent point
               Pnt1E = PntPolar(Pnt1P, Azimuth(onT2A, Pnt1D), 4.99, Double.MinValue)            ' First line
               PntIntDirDir(Pnt1P, Pnt1E, Cen1C, Pnt1D, onT1D)                                 ' Add intersection
               Pnt1E = PntPolar(onT1D, Azimuth(Pnt1D, onP2C), 4.99, Double.MinValue)            ' Second line
               Dim onT1E As Point3d
               PntIntDirDir(onT1D, Pnt1E, onP2E, onP2A, onT1E)                                 ' Ending point

               ' Create second arc
               Dim Arc2A As Point3d = PntPolar(onT1D, Azimuth(Pnt1D, Cen1C) + AngleInt(onT1D, onT1E, Cen1C), Distance(onT1D, onT1E, False), Double.MinValue)

               Dim oArcR As Double = 0.0#
               Dim onT1S As Point3d, onEP2A As Point3d, onEP2E As Point3d

               ' Keeps the candidate whose end is nearer the first pick; its center, two ends and
               ' center-to-tangent distance define the Arc.
               If Distance(onP1N, Arc1A, False) < Distance(onP1N, Arc2A, False) Then
                  onEP2A = onT1B : onT1S = onT1C : onEP2E = Arc1A
                  oArcR = Distance(onT1B, onT1C, False)
               Else
                  onEP2A = onT1D : onT1S = Arc2A : onEP2E = onT1E
                  oArcR = Distance(onT1D, onT1E, False)
               End If

               Using ocmtran As Transaction = ActDbs.TransactionManager.StartTransaction

                  Dim oBTRmodel As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                  Using ArcEnt As New Arc : ArcEnt.SetDatabaseDefaults()
                     ArcEnt.Center = onEP2A
                     ArcEnt.StartAngle = AngleMath(onEP2A, onT1S)
                     ArcEnt.EndAngle = AngleMath(onEP2A, onEP2E)
                     ArcEnt.Radius = oArcR
                     oBTRmodel.AppendEntity(ArcEnt)
                     ocmtran.AddNewlyCreatedDBObject(ArcEnt, True)
                  End Using
                  ocmtran.Commit()

               End Using

            Else
               EchoString(ActEdt, "DS> Insufficient Circle Intersections!", True)
            End If
         End If
      End If

      DrawClear(ActEdt)

   End Sub

End Module
