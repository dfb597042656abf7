' Fits one arc through three or more picked points and adds it to model space. Points are gathered
' until Enter is pressed, each with weight 1, and passed together to CircularArc3d.SetWeighted;
' with fewer than three points only a message is shown.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Module CrvCmdUtils

   '*** Create single arc from points picked points using the "best fit" method

   Public Sub QuickFit()

      SetCommandHelp(ActEdt, "")

      Dim ptL As New List(Of Point3d), bpL As New List(Of Double)

      EchoString(ActEdt, "DS> Pick points along curve in either direction ...", True)

      ' Get curve passthrough point via user input
      Do

         Dim OpPP As New PromptPointOptions(vbCrLf & "DS> Point on Curve:") : OpPP.AllowNone = True
         Dim ObjPP As PromptPointResult = ActEdt.GetPoint(OpPP)
         ' Enter ends collection; any other status, such as a cancel, just prompts again.
         If ObjPP.Status = PromptStatus.OK Then
            DrawDot(ActEdt, ObjPP.Value, 8)
            ptL.Add(ObjPP.Value) : bpL.Add(1.0#)
         ElseIf ObjPP.Status = PromptStatus.None Then
            Exit Do
         End If

      Loop

      DrawClear(ActEdt)

      If ptL.Count > 2 Then

         Using ocmtran As Transaction = ActDbs.TransactionManager.StartTransaction

            Dim oBTRmodel As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

            Dim CurvA As New CircularArc3d
            CurvA.SetWeighted(ptL, bpL)

            Dim Arc1st As Arc = AddArc(oBTRmodel, CurvA)

            ocmtran.Commit()

         End Using

      Else
         EchoString(ActEdt, "DS> Insufficient Points Picked !!!", True)
      End If

   End Sub

End Module
