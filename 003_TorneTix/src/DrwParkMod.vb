' Draws one row of parking stalls along an aisle edge the user picks. A prompt loop shows the
' current angle, width, depth and side, read from the registry. Keywords edit these settings until
' a start point is picked, and then an end point is asked for. Only after the end point are the
' settings written back. The stall lines and one back line are then built from the edge direction
' and added to model space in a single transaction.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Parking geometry (command DrwPrkGeo): a row of stalls along a picked aisle edge.
''' </summary>
Module DrwParkMod

    ''' <summary>
    ''' Pick the aisle edge from its start to its end point; the stalls are drawn on the chosen side
    ''' (Left or Right looking from start to end) at the stall angle to the edge. Each stall line
    ''' reaches the stall depth measured square to the edge, the stall width is measured square to
    ''' the stall lines, and a back line joins the ends of the first and last stall lines. For
    ''' example, a 26 long edge with width 2.6, depth 5.5 and angle 90 gives 11 stall lines (10
    ''' stalls) and one back line.
    ''' </summary>
    Public Sub Parking()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Const PrkPth As String = "DrwPrkGeo"
        Dim PrkAng As Double = DotNetSupp.GenRegistry.RegGetValue("C3DTools", PrkPth, "PrkAng", 90.0)
        Dim PrkWid As Double = DotNetSupp.GenRegistry.RegGetValue("C3DTools", PrkPth, "PrkWid", 2.6)
        Dim PrkDep As Double = DotNetSupp.GenRegistry.RegGetValue("C3DTools", PrkPth, "PrkDep", 5.5)
        Dim PrkSid As String = DotNetSupp.GenRegistry.RegGetValue("C3DTools", PrkPth, "PrkSid", "Left")
        Dim AllDone As Boolean = False
        ' Each keyword pass loops back to the start point prompt. The loop ends when a row is
        ' drawn, when any prompt is cancelled, or when the edge is unusable.
        While Not AllDone
            SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> Angle:{0}, Width:{1}, Depth:{2}, Side:{3}", PrkAng.ToString("0.00"), PrkWid.ToString("0.00"), PrkDep.ToString("0.00"), PrkSid), True)
            Dim Opt1 As New PromptPointOptions(vbCrLf & "DS> Pick Aisle Start Point or")
            Opt1.Keywords.Add("Angle")
            Opt1.Keywords.Add("Width")
            Opt1.Keywords.Add("Depth")
            Opt1.Keywords.Add("Side")
            Dim rs1 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(Opt1)
            If rs1.Status = PromptStatus.Keyword Then
                Select Case rs1.StringResult
                    Case "Angle"
                        Dim AngOpt As New PromptDoubleOptions(vbCrLf & "DS> Stall Angle (degrees):")
                        AngOpt.AllowNone = True
                        AngOpt.DefaultValue = PrkAng
                        Dim AngRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(AngOpt)
                        If AngRes.Status = PromptStatus.OK Then
                            ' An angle of zero is refused because Sin(0) divides the depth and
                            ' width below. A refused value keeps the previous angle and repeats
                            ' the prompt.
                            If AngRes.Value > 0 And AngRes.Value <= 90 Then PrkAng = AngRes.Value Else SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Angle must be over 0 and up to 90!", True)
                        Else
                            ' Any status other than OK from a sub-prompt ends the command, and
                            ' nothing is drawn or saved.
                            AllDone = True
                        End If
                    Case "Width"
                        Dim WidOpt As New PromptDoubleOptions(vbCrLf & "DS> Stall Width:")
                        WidOpt.AllowNone = True
                        WidOpt.AllowZero = False
                        WidOpt.AllowNegative = False
                        WidOpt.DefaultValue = PrkWid
                        Dim WidRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(WidOpt)
                        If WidRes.Status = PromptStatus.OK Then PrkWid = WidRes.Value Else AllDone = True
                    Case "Depth"
                        Dim DepOpt As New PromptDoubleOptions(vbCrLf & "DS> Stall Depth:")
                        DepOpt.AllowNone = True
                        DepOpt.AllowZero = False
                        DepOpt.AllowNegative = False
                        DepOpt.DefaultValue = PrkDep
                        Dim DepRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(DepOpt)
                        If DepRes.Status = PromptStatus.OK Then PrkDep = DepRes.Value Else AllDone = True
                    Case "Side"
                        ' Side has no prompt of its own: each time the keyword is given, it flips
                        ' between Left and Right.
                        PrkSid = IIf(PrkSid = "Left", "Right", "Left")
                    Case Else
                End Select
            ElseIf rs1.Status = PromptStatus.OK Then
                ' One row of stalls per command run.
                AllDone = True
                Dim PtBOpt As New PromptPointOptions(vbCrLf & "DS> Pick Aisle End Point: ")
                PtBOpt.UseBasePoint = True
                PtBOpt.BasePoint = rs1.Value
                Dim rs2 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PtBOpt)
                ' Leaving here skips the registry writes, so keyword changes made during this run
                ' are lost.
                If rs2.Status <> PromptStatus.OK Then Exit While
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", PrkPth, "PrkAng", PrkAng)
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", PrkPth, "PrkWid", PrkWid)
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", PrkPth, "PrkDep", PrkDep)
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", PrkPth, "PrkSid", PrkSid)

                ' Z is dropped, so the row lies in the XY plane at elevation 0 whatever the picked
                ' elevations are.
                Dim BegPnt As New Point3d(rs1.Value.X, rs1.Value.Y, 0)
                Dim EndPnt As New Point3d(rs2.Value.X, rs2.Value.Y, 0)
                Dim EdgLen As Double = BegPnt.DistanceTo(EndPnt)
                ' A zero-length edge has no direction to normalise. The settings have already been
                ' saved at this point.
                If EdgLen < Tolerance.Global.EqualPoint Then Exit While
                Dim EdgDir As Vector3d = BegPnt.GetVectorTo(EndPnt).GetNormal
                Dim AngRad As Double = PrkAng * Math.PI / 180.0
                ' Left turns the stall lines counter-clockwise from the edge, Right clockwise.
                Dim StlDir As Vector3d = EdgDir.RotateBy(IIf(PrkSid = "Left", AngRad, -AngRad), Vector3d.ZAxis)
                Dim StlLen As Double = PrkDep / Math.Sin(AngRad)
                Dim StlStp As Double = PrkWid / Math.Sin(AngRad)
                ' The small addition keeps an edge that is an exact multiple of the step from
                ' losing a stall to rounding, as when 26 / 2.6 comes out just under 10.
                Dim StlCnt As Integer = CInt(Math.Floor(EdgLen / StlStp + 0.000001))
                If StlCnt < 1 Then
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Edge too short for one stall!", True)
                    Exit While
                End If

                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim SpcRec As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
                    Dim BakBeg As Point3d = Point3d.Origin, BakEnd As Point3d = Point3d.Origin
                    ' Running from 0 to StlCnt draws StlCnt + 1 lines, which bound StlCnt stalls.
                    ' Edge length beyond the last whole step is left without a line.
                    For StlInd As Integer = 0 To StlCnt
                        Dim StlBeg As Point3d = BegPnt + EdgDir * (StlStp * StlInd)
                        Dim StlEnd As Point3d = StlBeg + StlDir * StlLen
                        Dim StlLin As New Line(StlBeg, StlEnd)
                        StlLin.SetDatabaseDefaults()
                        SpcRec.AppendEntity(StlLin)
                        Trans.AddNewlyCreatedDBObject(StlLin, True)
                        ' BakBeg is taken from the first line only, while BakEnd is overwritten on
                        ' every pass and so ends at the last line. The back line therefore spans
                        ' the whole row at stall depth.
                        If StlInd = 0 Then BakBeg = StlEnd
                        BakEnd = StlEnd
                    Next
                    Dim BakLin As New Line(BakBeg, BakEnd)
                    BakLin.SetDatabaseDefaults()
                    SpcRec.AppendEntity(BakLin)
                    Trans.AddNewlyCreatedDBObject(BakLin, True)
                    ' If anything throws before this point, the transaction is disposed without a
                    ' commit, so no partial row is left in the drawing.
                    Trans.Commit()
                End Using
                ' The count reported is the number of stalls, which is one less than the number of
                ' stall lines drawn.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> {0} Stalls Drawn", StlCnt), True)
            Else
                AllDone = True
            End If
        End While
    End Sub

End Module
