' Two interactive commands for survey points in the active drawing. Elevation has the user select
' points and shows their current elevation range. It then rewrites their elevations by one of five
' methods: a fixed value, object snaps, a grade, ratio, slope or offset from a reference point, a
' chosen surface, or a plain vertical shift. GroupCommands works on point groups whose names match
' a wildcard pattern: it selects their objects, lists their point ranges, deletes them, or sorts
' selected points into groups by whether they lie above, on or below a surface. Both commands save
' the chosen option in the registry under "C3DTools" keys so the next run offers it as the
' default, and both commit one transaction at the end.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp
Imports acGeometry = Autodesk.AutoCAD.Geometry
Imports acDbServ = Autodesk.AutoCAD.DatabaseServices

Partial Public Module PntCmdUtils

  Public Sub Elevation()
    ActEdt.SetCommandHelp("")

    ' The transaction spans all prompts and edits, so every elevation change made below is kept or
    ' dropped together.
    Using acTrans = ActDbs.TransactionManager.StartTransaction()
      Dim colPnt As List(Of SurveyPoint) = Points.SelectPoints("")

      If colPnt.Count > 0 Then
        ' Min starts at the largest double and max at the most negative, so any real elevation
        ' replaces both; elevations 10.5 and 12.25 print as "10.50 > 12.25".
        Dim dblMin As Double = Double.MaxValue
        Dim dblMax As Double = Double.MinValue
        For Each pObj In colPnt
          dblMin = Math.Min(dblMin, pObj.Elevation)
          dblMax = Math.Max(dblMax, pObj.Elevation)
        Next
        Dim dblStr As String = Format(dblMin, "0.00") & " > " & Format(dblMax, "0.00")

        ActEdt.EchoString("DS> Current Range: " & dblStr, True)

        Dim pPOK As New PromptKeywordOptions(vbCrLf & "DS> Set Elevations:")
        pPOK.Keywords.Add("Absolute")
        pPOK.Keywords.Add("Objects")
        pPOK.Keywords.Add("Relative")
        pPOK.Keywords.Add("Surface")
        pPOK.Keywords.Add("Vertical")
        pPOK.AllowNone = True
        ' The default is the method used last, falling back to "Vertical" when nothing is stored
        ' yet.
        pPOK.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", "PntEdtElv", "MthOpt", "Vertical"))
        Dim pPrs = ActEdt.GetKeywords(pPOK)
        If pPrs.Status = PromptStatus.OK Or pPrs.Status = PromptStatus.Keyword Then

          ' The choice is saved before the method runs, so it becomes the next default even if a
          ' later prompt is cancelled.
          GenRegistry.RegPutValue("C3DTools", "PntEdtElv", "MthOpt", pPrs.StringResult)

          Select Case pPrs.StringResult
            Case "Absolute"
              Dim pPOD As New PromptDoubleOptions(vbCrLf & "DS> New Elevation:")
              Dim pPrd = ActEdt.GetDouble(pPOD)
              If pPrd.Status = PromptStatus.OK Then
                For Each pObj In colPnt
                  Points.SetElevation(pObj, pPrd.Value)
                Next
              End If
            Case "Objects"
              For Each ptObj In colPnt
                ' Each point's own location is the snap input; points whose result fails the
                ' validity check keep their elevation.
                Dim vecLoc = ActEdt.GetOsnap(ptObj.Location, "", False)
                If SupExtPoint3d.IsValid(vecLoc) Then Points.SetElevation(ptObj, vecLoc.Z)
              Next
            Case "Relative"
              ' Relative mode keeps its own remembered sub-option, separate from the main method
              ' choice.
              Dim strTyp As String = CStr(GenRegistry.RegGetValue("C3DTools", "PntEdtElv", "RelOpt", "Grade"))

              Dim pntRef As acGeometry.Point3d
              Dim recPnt = Points.SelectPoint("DS> Reference Point:", pntRef)
              If recPnt.ValPik Then

                Dim blnDun As Boolean = False
                ' Typing a keyword switches the mode and asks again, a number applies the change
                ' and ends the loop, and cancel ends it with nothing changed; any other status
                ' simply repeats the prompt.
                While Not blnDun

                  Dim strPOM As String = ""
                  Select Case strTyp
                    Case "Grade" : strPOM = "Percent Grade"
                    Case "Ratio" : strPOM = "Ratio To One"
                    Case "Slope" : strPOM = "Degree of Slope"
                    Case "Vertical" : strPOM = "Vertical Difference"
                  End Select

                  Dim pPOD As New PromptDoubleOptions(vbCrLf & "DS> " & strPOM & ":")
                  pPOD.Keywords.Add("Grade")
                  pPOD.Keywords.Add("Slope")
                  pPOD.Keywords.Add("Ratio")
                  pPOD.Keywords.Add("Vertical")
                  pPOD.Keywords.Default = strTyp
                  ' Zero is refused, which also keeps the Ratio case from dividing by zero.
                  pPOD.AllowZero = False

                  Dim recPrd = ActEdt.GetDouble(pPOD)
                  If recPrd.Status = PromptStatus.Keyword Then
                    strTyp = recPrd.StringResult
                  ElseIf recPrd.Status = PromptStatus.OK Then
                    For Each ptObj In colPnt
                      ' New elevation equals the reference point's Z plus a rise derived from the
                      ' distance to each point.
                      Dim dblDst As Double = SupExtPoint3d.DistanceTo(recPnt.PntLoc, ptObj.Location, False)
                      Dim dblVrt As Double = recPnt.PntLoc.Z

                      Select Case strTyp
                        ' With reference Z 100 and distance 50: Grade 2 gives 101, Ratio 4 gives
                        ' 112.5, Slope 45 gives 150, and Vertical 3 gives 103 regardless of
                        ' distance.
                        Case "Grade" : dblVrt += (dblDst * (recPrd.Value / 100))
                        Case "Ratio" : dblVrt += (dblDst / recPrd.Value)
                        Case "Slope" : dblVrt += (dblDst * Math.Tan(GenDouble.ToRadians(recPrd.Value)))
                        Case "Vertical" : dblVrt += recPrd.Value
                      End Select
                      ' Points already at exactly the computed Z are not rewritten.
                      If ptObj.Location.Z.Equals(dblVrt) = False Then
                        Points.SetElevation(ptObj, dblVrt)
                      End If
                    Next
                    blnDun = True
                  ElseIf recPrd.Status = PromptStatus.Cancel Then
                    blnDun = True
                  End If

                End While
              End If
              ' Stored even when no reference point was picked, so a mode switch made in the loop
              ' is remembered.
              GenRegistry.RegPutValue("C3DTools", "PntEdtElv", "RelOpt", strTyp)

            Case "Surface"
              ' Surface names come from the keys of the surface name dictionary.
              Dim strNam = New List(Of String)(Surfaces.GetNameDict.KeyArray)

              If strNam.Count > 0 Then
                Dim strSur As String = ""
                ' With several surfaces the names are listed numbered from 1, and the integer
                ' prompt is limited to that range so Value - 1 is a valid index; a cancelled
                ' prompt leaves strSur empty and nothing is updated.
                If strNam.Count > 1 Then
                  ActEdt.ShowTextScreen()
                  ActEdt.EchoString("Defined Surfaces:", True)
                  For intJ = 1 To strNam.Count
                    ActEdt.EchoString(intJ.ToString.PadLeft(3) & ". " & strNam(intJ - 1), True)
                  Next

                  Dim pPIO As New Autodesk.AutoCAD.EditorInput.PromptIntegerOptions(vbCrLf & "DS> Surface:")
                  pPIO.LowerLimit = 1
                  pPIO.UpperLimit = strNam.Count
                  Dim pPOI = ActEdt.GetInteger(pPIO)
                  If pPOI.Status = PromptStatus.OK Then strSur = strNam(pPOI.Value - 1)
                Else
                  strSur = strNam(0)

                  ActEdt.EchoString("DS> Only one surface, selection automatic.", True)
                End If

                If GenStrings.IsValid(strSur) Then
                  Dim pntLoc As New List(Of acGeometry.Point3d)

                  ' Locations are copied in selection order because the loop below pairs each
                  ' point with pntLoc by index after ElevatePoints sets the Z values.
                  For Each ptObj In colPnt
                    pntLoc.Add(ptObj.Location)
                  Next
                  Surfaces.ElevatePoints(pntLoc, strSur)

                  For intI = 0 To colPnt.Count - 1
                    Points.SetElevation(colPnt(intI), pntLoc(intI).Z)
                  Next
                  ActEdt.EchoString("DS> Total of (" & pntLoc.Count & ") Points Updated.", True)
                End If
              Else
                ActEdt.EchoString("DS> No Surfaces Defined !!!", True)
              End If
            Case "Vertical"
              Dim pPOD As New PromptDoubleOptions(vbCrLf & "DS> Vert Offset:")
              ' A zero offset is refused, since it would change nothing.
              pPOD.AllowZero = False
              Dim pPrd = ActEdt.GetDouble(pPOD)
              If pPrd.Status = PromptStatus.OK Then
                For Each ptObj In colPnt
                  Points.SetElevation(ptObj, ptObj.Elevation + pPrd.Value)
                Next

              End If
          End Select
        End If
      End If
      ' Committed whatever branch ran, including when no points were selected or a prompt was
      ' cancelled.
      acTrans.Commit()
    End Using

  End Sub

  Public Sub GroupCommands()
    ' Registry key name under which this command's last option is stored.
    Dim strCmd As String = "PntGrpCmd"
    ActEdt.SetCommandHelp("")

    Dim pPOK As New PromptKeywordOptions(vbCrLf & "DS> Option ")
    pPOK.Keywords.Add("Highlight")
    pPOK.Keywords.Add("Numbers")
    pPOK.Keywords.Add("Purge")
    pPOK.Keywords.Add("Surface")
    pPOK.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", strCmd, "PriOpt", "Numbers"))

    Dim recPrs = ActEdt.GetKeywords(pPOK)
    ' A cancelled option prompt skips the transaction and leaves the stored default unchanged.
    If recPrs.Status = PromptStatus.OK Then
      GenRegistry.RegPutValue("C3DTools", strCmd, "PriOpt", recPrs.StringResult)

      Using acTrans = ActDbs.TransactionManager.StartTransaction()
        Select Case recPrs.StringResult
          Case "Highlight"
            Dim colObj As New List(Of acDbServ.ObjectId)

            Dim pPOS As New PromptStringOptions(vbCrLf & "DS> Groups Matching:")
            pPOS.DefaultValue = "*"
            Dim pPrs = ActEdt.GetString(pPOS)
            If pPrs.Status = PromptStatus.OK Then
              Dim strFil As String = pPrs.StringResult

              For Each strGrp In Points.GroupNames()
                ' Both sides are uppercased so Highlight matches patterns regardless of case,
                ' unlike Numbers and Purge, which apply Like to the strings as entered.
                If strGrp.ToUpper Like strFil.ToUpper Then
                  Dim colGrp As List(Of ObjectId) = Points.GroupObjectIds(strGrp)

                  For Each idObj In colGrp
                    ' Object ids from every matching group are gathered into one list and handed
                    ' to the editor as the current selection.
                    SupExtObjectId.CheckAdd(colObj, idObj)
                  Next
                End If
              Next
              ActEdt.SetSelection(colObj)
            End If

          Case "Numbers"
            Dim pPOS As New PromptStringOptions(vbCrLf & "DS> Groups Matching:")
            pPOS.DefaultValue = "*"
            Dim pPrs = ActEdt.GetString(pPOS)
            If pPrs.Status = PromptStatus.OK Then
              Dim colStr As New List(Of String)
              Dim strFil As String = pPrs.StringResult

              For Each strGrp In Points.GroupNames()
                If strGrp Like strFil Then
                  Dim strRng As String = Points.GroupRange(strGrp)
                  ' Groups that return no range are still listed, marked "(No Points)".
                  If Not GenStrings.IsValid(strRng) Then strRng = "(No Points)"
                  colStr.Add("DS> " & strGrp & ": " & strRng)
                End If
              Next
              ' Every line shares the "DS> " prefix, so sorting orders the output by group name.
              colStr.Sort()
              For Each strGrp In colStr
                ActEdt.EchoString(strGrp, True)
              Next
            End If
          Case "Purge"
            Dim pPOS As New PromptStringOptions(vbCrLf & "DS> Groups Matching:")
            pPOS.DefaultValue = "*"
            Dim pPrs = ActEdt.GetString(pPOS)
            If pPrs.Status = PromptStatus.OK Then
              Dim strFil As String = pPrs.StringResult

              For Each strGrp In Points.GroupNames()
                ' Each matching group is deleted as soon as its name matches, with no confirmation
                ' prompt.
                If strGrp Like strFil Then Points.GroupDelete(strGrp)
              Next
            End If
          Case "Surface"
            Dim colPnt As List(Of SurveyPoint) = Points.SelectPoints("")
            If colPnt.Count > 0 Then
              Dim recSur = Surfaces.EditorSelect()
              If recSur.ValRes Then

                ' The drawing's decimal precision sets the tolerance for calling a point level
                ' with the surface.
                Dim intDec As Integer = ActEdt.Decimals()
                ' The chosen surface is activated before any elevations are sampled from it.
                Surfaces.Activate(recSur.SurNam)

                ' Maps each target group name to the identifiers of the points that belong in it.
                Dim colGrp As New Dictionary(Of String, List(Of String))
                For Each recPnt In colPnt
                  Dim strGrp As String = ""
                  Dim dblInc As Double
                  Dim dblElv = Surfaces.ElevAtPoint(recPnt.Location, recSur.SurNam)
                  dblInc = GenDouble.Subtract(recPnt.Elevation, dblElv)

                  ' The difference is rounded before testing; with 2 decimals, 0.004 rounds to
                  ' 0.00 and goes to EQUALS, while 0.006 goes to ABOVE.
                  If GenDouble.RoundTo(dblInc, intDec).Equals(0.0#) Then
                    strGrp = recSur.SurNam & "-EQUALS"
                  ElseIf dblInc > 0.0# Then
                    strGrp = recSur.SurNam & "-ABOVE"
                  ElseIf dblInc < 0.0# Then
                    strGrp = recSur.SurNam & "-BELOW"
                  End If
                  ' The first point for a name creates its list, and later points are appended to
                  ' it.
                  If Not colGrp.ContainsKey(strGrp) Then
                    colGrp.Add(strGrp, New List(Of String)({recPnt.Point}))
                  Else
                    colGrp.Item(strGrp).Add(recPnt.Point)
                  End If
                Next

                If colGrp.Count > 0 Then
                  For Each recGrp In colGrp
                    ' Each group is created before its points are added, and the group name is
                    ' built from the surface name plus an EQUALS, ABOVE or BELOW suffix.
                    Points.GroupAdd(recGrp.Key)
                    Points.GroupPointsAdd(recGrp.Key, recGrp.Value)
                  Next
                End If
              End If
            End If
        End Select

        ' Group creation, deletion and point assignment are all committed here in one step.
        acTrans.Commit()
      End Using
    End If
  End Sub

End Module
