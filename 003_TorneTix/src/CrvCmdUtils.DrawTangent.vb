' Continues drawing from one end of an existing line or arc, so the new line or arc starts at that
' end. The chosen curve type is kept in the registry as the next default. The picked entity is
' read for its end points (and a middle point for arcs), ordered so the end nearest the pick comes
' last, and redrawn by a scripted ARC or LINE command. That copy is erased again with ERASE Last,
' and the chosen command is then started with an empty reply, which in AutoCAD continues from the
' end of the most recently drawn line or arc.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.EditorInput.Editor

Imports DotNetSupp

Partial Public Module CrvCmdUtils

   '*** Draw a line or arc tangent to picked entity ***

   Public Sub DrawTangent()

      '***
      SetCommandHelp(ActEdt, "")

      ' get type of curve to draw via user input
      Dim ePKO As New PromptKeywordOptions(vbCrLf & "DS> Draw Tangent:")

      With ePKO
         .Keywords.Add("Arc") : .Keywords.Add("Line")
         .Keywords.Default = RegGetValue("C3DTools", "CrvDrwTan", "PriOpt", "Arc")
      End With

      Dim ePKR As PromptResult = ActEdt.GetKeywords(ePKO)
      If ePKR.Status <> PromptStatus.OK Then Exit Sub
      ' Only a confirmed choice is stored, so a cancel leaves the previous default in place.
      RegPutValue("C3DTools", "CrvDrwTan", "PriOpt", ePKR.StringResult)

      ' Allow user to select a single arc or line entity.
      Dim OpSeg As New PromptEntityOptions(vbCrLf & "DS> Pick Segment Near Desired End:")
      Dim ObjSeg As PromptEntityResult = ActEdt.GetEntity(OpSeg)
      If ObjSeg.Status <> PromptStatus.OK Then Exit Sub

      Dim begPnt As Point3d, midPnt As Point3d, endPnt As Point3d

      Dim EntStr As String = ""
      Using ocmtran As Transaction = ActDbs.TransactionManager.StartTransaction
         Dim ent As Entity = ObjSeg.ObjectId.GetObject(OpenMode.ForRead)
         ' Only type names that give Arc or Line are handled below; any other entity fills in no
         ' points.
         EntStr = SplitLast(ent.GetType.ToString, "")

         Select Case EntStr

            Case "Arc"
               Dim ArcEnt As Arc = CType(ent, Arc)

               begPnt = ArcEnt.StartPoint : Dim cntPnt = ArcEnt.Center : endPnt = ArcEnt.EndPoint
               midPnt = SupExtArc.MidPoint(ArcEnt)

            Case "Line"
               Dim LinEnt As Line = CType(ent, Line)

               begPnt = LinEnt.StartPoint : endPnt = LinEnt.EndPoint

         End Select

         ocmtran.Commit()

      End Using

      If begPnt.IsValid And endPnt.IsValid Then

         ' If the pick is farther from endPnt than from begPnt the two are swapped, so endPnt is
         ' always the end nearest the pick and the redrawn copy finishes there.
         If DistanceTo(ObjSeg.PickedPoint, endPnt, False) > DistanceTo(ObjSeg.PickedPoint, begPnt, False) Then SwapWith(begPnt, endPnt)

         Dim runRet As Integer = -1

         ' Hides the echo of the scripted commands; CMDECHO is set back to 1 afterwards rather
         ' than to its earlier value.
         SetSystemVariable("CMDECHO", 0)

         If EntStr = "Arc" Then
            Using ResBuf As New ResultBuffer
               ResBuf.Add(New TypedValue(CInt(LispDataType.Text), "_.ARC"))
               ResBuf.Add(New TypedValue(CInt(LispDataType.Point3d), begPnt))
               ResBuf.Add(New TypedValue(CInt(LispDataType.Point3d), midPnt))
               ResBuf.Add(New TypedValue(CInt(LispDataType.Point3d), endPnt))
               ResBuf.Add(New TypedValue(CInt(LispDataType.Text), ""))
               runRet = RunCommand(ResBuf)
            End Using

         ElseIf EntStr = "Line" Then
            Using ResBuf As New ResultBuffer
               ResBuf.Add(New TypedValue(CInt(LispDataType.Text), "_.LINE"))
               ResBuf.Add(New TypedValue(CInt(LispDataType.Point3d), begPnt))
               ResBuf.Add(New TypedValue(CInt(LispDataType.Point3d), endPnt))
               ResBuf.Add(New TypedValue(CInt(LispDataType.Text), ""))
               runRet = RunCommand(ResBuf)
            End Using

         End If

         SetSystemVariable("CMDECHO", 1)

         ' The copy is erased and the new command started only when the redraw call returned a
         ' value equal to PromptStatus.OK.
         If runRet = PromptStatus.OK Then

            SetSystemVariable("CMDECHO", 0)

            ' Erase previous entity.
            Using ResBuf As New ResultBuffer
               ResBuf.Add(New TypedValue(CInt(LispDataType.Text), "_.ERASE"))
               ResBuf.Add(New TypedValue(CInt(LispDataType.Text), "_L"))
               ResBuf.Add(New TypedValue(CInt(LispDataType.Text), ""))
               runRet = RunCommand(ResBuf)
            End Using

            SetSystemVariable("CMDECHO", 1)

            Using ResBuf As New ResultBuffer
               ' The keyword stored earlier, upper-cased, becomes the command, and the empty text
               ' answers its first prompt with Enter.
               ResBuf.Add(New TypedValue(CInt(LispDataType.Text), "_." & ePKR.StringResult.ToUpper))
               ResBuf.Add(New TypedValue(CInt(LispDataType.Text), ""))
               runRet = RunCommand(ResBuf)
            End Using

         End If

      End If

   End Sub

End Module
