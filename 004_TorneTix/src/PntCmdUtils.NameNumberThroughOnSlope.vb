' Four point commands work on Civil 3D COGO points in the active drawing, each inside its own
' transaction that is always committed, even when a pick or prompt is cancelled, because every
' early exit jumps to the TheEnd label. One command copies values between a point's name and its
' number. The others take a begin and an end pick, derive a direction, distances and an elevation
' change, and build new survey points from them. New points are only collected in a list while the
' user is prompted, then created together through Points.Add, which reports a shortfall with a
' single message. Prompt defaults are remembered between runs through the C3DTools registry
' values.
Imports System
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp
Imports ADSK = Autodesk


Partial Public Module PntCmdUtils


    '*************************************************************************************************************************************************
    Public Sub NameNumber()

        SetCommandHelp(ActEdt, "")
        Using ActTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            EchoString(ActEdt, "DS> Select Points ...", True)
            Dim PickedPoints As List(Of SurveyPoint) = SelectPoints("")
            If PickedPoints.Count > 0 Then
                Dim PntOptions As New PromptKeywordOptions(vbCrLf & "DS> Transfer To:")
                PntOptions.Keywords.Add("Numbers")
                PntOptions.Keywords.Add("nAmes")
                ' The default keyword is the last choice saved under PntNamNum/UseMth, or
                ' "Numbers" on first use; the accepted choice is written back below so the next
                ' run offers it again.
                PntOptions.Keywords.Default = RegGetValue("C3DTools", "PntNamNum", "UseMth", "Numbers")
                Dim PntResult As PromptResult = ActEdt.GetKeywords(PntOptions)
                If PntResult.Status = PromptStatus.OK Then
                    RegPutValue("C3DTools", "PntNamNum", "UseMth", PntResult.StringResult)
                    ' StringResult holds the keyword exactly as it was added, so these comparisons
                    ' must match the mixed case "nAmes" spelling used in the Keywords list.
                    If PntResult.StringResult = "Numbers" Then
                        For Each sp As SurveyPoint In PickedPoints
                            Dim cpt As CogoPoint = sp.ObjectId.GetObject(OpenMode.ForWrite)
                            ' Only names that are numeric and contain no period are converted:
                            ' "105" becomes number 105, while "105.5" or "A1" leave the point
                            ' unchanged.
                            If IsNumeric(cpt.PointName) = True AndAlso cpt.PointName.Contains(".") = False Then
                                Try
                                    ' A failed assignment is caught per point and echoed, so the
                                    ' remaining selected points are still processed.
                                    cpt.PointNumber = GenStrings.ToInteger(cpt.PointName)
                                Catch ex As System.Exception
                                    EchoString(ActEdt, "DS> Error Setting Number to " & GenStrings.ToInteger(cpt.PointName).ToString, True)
                                End Try
                            End If
                        Next
                    End If
                    If PntResult.StringResult = "nAmes" Then
                        For Each sp As SurveyPoint In PickedPoints
                            Dim cpt As CogoPoint = sp.ObjectId.GetObject(OpenMode.ForWrite)
                            Try
                                ' Unlike the number branch, every selected point is renamed with
                                ' no filter on its current name.
                                cpt.PointName = cpt.PointNumber.ToString
                            Catch ex As System.Exception
                                EchoString(ActEdt, "DS> Error Setting Name to " & cpt.PointNumber.ToString, True)
                            End Try
                        Next
                    End If
                End If
            End If
            ' Reached even when the selection is empty or the keyword prompt is cancelled; nothing
            ' is written in those cases.
            ActTrans.Commit()
        End Using

    End Sub
    Public Sub Offset()

        Dim SurvPoints As List(Of SurveyPoint)
        Dim BegPoint As PickPoint
        Dim EndPoint As PickPoint

        SetCommandHelp(ActEdt, "")

        Dim Direction As Double
        Dim Distance2D As Double
        Dim Distance3D As Double
        Dim DeltElev As Double

        Using ActTrans As Transaction = ActDbs.TransactionManager.StartTransaction

            BegPoint = SelectPoint("DS> Begin Point:", Nothing)
            ' A cancelled pick jumps past the prompting so the transaction is still committed with
            ' no points created.
            If Not BegPoint.ValPik Then GoTo TheEnd

            EndPoint = SelectPoint("DS> Ending Point:", BegPoint.PntLoc)
            If Not EndPoint.ValPik Then GoTo TheEnd

            ' Direction is the begin-to-end azimuth; every station is laid out along it from the
            ' begin point.
            Direction = Azimuth(BegPoint.PntLoc, EndPoint.PntLoc)
            Distance3D = Distance(BegPoint.PntLoc, EndPoint.PntLoc, True)
            Distance2D = Distance(BegPoint.PntLoc, EndPoint.PntLoc, False)
            DeltElev = EndPoint.PntLoc.Z - BegPoint.PntLoc.Z
            ' Echoes slope (S), horizontal (H) and vertical (V) differences between the two picks,
            ' each to three decimals.
            EchoString(ActEdt, "(" & BegPoint.PntNam & ">" & EndPoint.PntNam & ")  S:" & Distance3D.ToString("0.000") & "  H:" & Distance2D.ToString("0.000") & "  V:" & DeltElev.ToString("0.000"), True)

            SurvPoints = New List(Of SurveyPoint)

            Dim ExitFlag As Boolean = False
            DrawClear(ActEdt)

            ' One pass per station; pressing Enter at the distance prompt returns a non-OK status
            ' because AllowNone is set, which ends the loop.
            Do

                Dim Options As New PromptDistanceOptions(vbCrLf & "DS> Horizontal Distance:")
                Options.AllowNone = True
                Options.UseBasePoint = True
                Options.BasePoint = BegPoint.PntLoc
                Dim Result As PromptDoubleResult = ActEdt.GetDistance(Options)
                If Result.Status = PromptStatus.OK Then

                    ' P1 is the station point at the entered horizontal distance from the begin
                    ' point along Direction.
                    Dim P1 As Point3d = PntPolar(BegPoint.PntLoc, Direction, Result.Value, Double.MinValue)
                    GrDraw(BegPoint.PntLoc, P1, -1, False)
                    ' BackAzimuth points from P1 back toward the begin point; adding 90 gives the
                    ' left side and adding 270 the right, which differ by 180 so the two offsets
                    ' fall on opposite sides of the line.
                    Dim BackAzimuth As Double = Azimuth(P1, BegPoint.PntLoc)
                    GrMarker(P1, -1)
                    GrArrow(P1, BackAzimuth + 90, -1)

                    Dim OptionsLeft As New PromptDistanceOptions(vbCrLf & "DS> Left Offset:")
                    OptionsLeft.AllowNone = True
                    OptionsLeft.UseBasePoint = True
                    OptionsLeft.BasePoint = P1
                    Dim ResultLeft As PromptDoubleResult = ActEdt.GetDistance(OptionsLeft)
                    ' Skipping the left offset with Enter creates no left point, but the right
                    ' offset is still asked for at the same station.
                    If ResultLeft.Status = PromptStatus.OK Then

                        Dim P2 As Point3d = PntPolar(P1, BackAzimuth + 90, ResultLeft.Value, Double.MinValue)

                        Dim SP1 As New SurveyPoint
                        SP1.Point = "<Auto>"
                        SP1.Northing = P2.Y
                        SP1.Easting = P2.X
                        ' Offset points take P1's elevation directly; no slope is applied across
                        ' the offset.
                        SP1.Elevation = P1.Z
                        SP1.RawDescription = ""

                        DrawDot(ActEdt, SP1.Location, 10)
                        ' Points are only queued here; nothing is added to the drawing until the
                        ' loop ends.
                        SurvPoints.Add(SP1)

                    End If
                    GrMarker(P1, -1)
                    GrArrow(P1, BackAzimuth + 90, -1)

                    GrMarker(P1, -1)
                    GrArrow(P1, BackAzimuth + 270, -1)
                    Dim OptionsRight As New PromptDistanceOptions(vbCrLf & "DS> Right Offset:")
                    OptionsRight.AllowNone = True
                    OptionsRight.UseBasePoint = True
                    OptionsRight.BasePoint = P1
                    Dim ResultRight As PromptDoubleResult = ActEdt.GetDistance(OptionsRight)
                    If ResultRight.Status = PromptStatus.OK Then

                        Dim P3 As Point3d = PntPolar(P1, BackAzimuth + 270, ResultRight.Value, Double.MinValue)

                        Dim SP2 As New SurveyPoint
                        SP2.Point = "<Auto>"
                        SP2.Northing = P3.Y
                        SP2.Easting = P3.X
                        SP2.Elevation = P1.Z
                        SP2.RawDescription = ""

                        DrawDot(ActEdt, SP2.Location, 10)
                        SurvPoints.Add(SP2)

                    End If
                    GrMarker(P1, -1)
                    GrArrow(P1, BackAzimuth + 270, -1)

                    GrDraw(BegPoint.PntLoc, P1, -1, False)

                Else
                    ExitFlag = True
                End If

            Loop Until ExitFlag
            ' Temporary graphics are cleared before the queued points are created.
            DrawClear(ActEdt)

            ' Points.Add returns the points it created, so a shorter result than the request means
            ' at least one failed; which one is not reported.
            If Points.Add(SurvPoints, True, "").Count < SurvPoints.Count Then EchoString(ActEdt, "DS> Error Creating One or More Points !!!", True)

TheEnd:
            ActTrans.Commit()
        End Using

    End Sub
    Public Sub OnLine()

        Dim SurvPoints As List(Of SurveyPoint)
        Dim BegPoint As PickPoint
        Dim EndPoint As PickPoint

        DrawClear(ActEdt)
        SetCommandHelp(ActEdt, "")

        Dim Direction As Double
        Dim Distance2D As Double
        Dim Distance3D As Double
        Dim DeltElev As Double

        Using ActTrans As Transaction = ActDbs.TransactionManager.StartTransaction

            BegPoint = SelectPoint("DS> Begin Point:", Nothing)
            If Not BegPoint.ValPik Then GoTo TheEnd

            EndPoint = SelectPoint("DS> Ending Point:", BegPoint.PntLoc)
            If Not EndPoint.ValPik Then GoTo TheEnd

            Direction = Azimuth(BegPoint.PntLoc, EndPoint.PntLoc)
            Distance3D = Distance(BegPoint.PntLoc, EndPoint.PntLoc, True)
            Distance2D = Distance(BegPoint.PntLoc, EndPoint.PntLoc, False)
            DeltElev = EndPoint.PntLoc.Z - BegPoint.PntLoc.Z
            EchoString(ActEdt, "(" & BegPoint.PntNam & ">" & EndPoint.PntNam & ")  S:" & Distance3D.ToString("0.000") & "  H:" & Distance2D.ToString("0.000") & "  V:" & DeltElev.ToString("0.000"), True)

            ' The reference line, begin marker and direction arrow stay on screen for the whole
            ' command and are cleared only after the transaction ends.
            DrawLine(ActEdt, BegPoint.PntLoc, EndPoint.PntLoc, 7)
            DrawTriangle(ActEdt, BegPoint.PntLoc, 8)
            DrawArrow(ActEdt, EndPoint.PntLoc, Direction, 8)

            SurvPoints = New List(Of SurveyPoint)

            Dim ExitFlag As Boolean = False
            Do

                Dim Options As New PromptDistanceOptions(vbCrLf & "DS> Horizontal Distance:")
                Options.AllowNone = True
                Options.UseBasePoint = True
                ' The prompt's base point has its Z set to zero, but the entered value is applied
                ' from the begin point's real coordinates below.
                Options.BasePoint = New Point3d(BegPoint.PntLoc.X, BegPoint.PntLoc.Y, 0)
                Dim Result As PromptDoubleResult = ActEdt.GetDistance(Options)
                If Result.Status = PromptStatus.OK Then

                    Dim NewPoint As Point3d = PntPolar(BegPoint.PntLoc, Direction, Result.Value, Double.MinValue)

                    Dim NewSurvPoint As New SurveyPoint
                    NewSurvPoint.Point = "<Auto>"
                    NewSurvPoint.Northing = NewPoint.Y
                    NewSurvPoint.Easting = NewPoint.X
                    ' Elevation is interpolated in proportion to horizontal distance: with
                    ' DeltElev 10, Distance2D 50 and an entered 20, 10 × 20/50 = 4 is added to
                    ' NewPoint's Z.
                    NewSurvPoint.Elevation = NewPoint.Z + (DeltElev * (Result.Value / Distance2D))
                    NewSurvPoint.RawDescription = BegPoint.PntNam & ":" & EndPoint.PntNam & "@" & Result.Value.ToString("0.00")
                    DrawDot(ActEdt, NewSurvPoint.Location, 8)
                    ' Refreshes the screen so each new dot is visible before the next distance
                    ' prompt.
                    ActEdt.UpdateScreen()

                    SurvPoints.Add(NewSurvPoint)

                Else
                    ExitFlag = True
                End If

            Loop Until ExitFlag

            If Points.Add(SurvPoints, True, "").Count < SurvPoints.Count Then EchoString(ActEdt, "DS> Error Creating One or More Points !!!", True)

TheEnd:
            ActTrans.Commit()
        End Using

        ' Placed after the Using block so the graphics are removed on every path, including a
        ' cancelled pick.
        DrawClear(ActEdt)

    End Sub
    Public Sub OnSlope()

        Dim BegPoint As PickPoint
        Dim EndPoint As PickPoint
        SetCommandHelp(ActEdt, "")
        Using ActTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            BegPoint = SelectPoint("DS> Begin Point:", Nothing)
            If Not BegPoint.ValPik Then GoTo TheEnd
            EndPoint = SelectPoint("DS> Ending Point:", BegPoint.PntLoc)
            If Not EndPoint.ValPik Then GoTo TheEnd
            DrawLine(ActEdt, BegPoint.PntLoc, EndPoint.PntLoc, 4)
            DrawArrow(ActEdt, HalfWayTo(BegPoint.PntLoc, EndPoint.PntLoc), Azimuth(BegPoint.PntLoc, EndPoint.PntLoc), 7)
            DrawDot(ActEdt, EndPoint.PntLoc, 5)
            Dim Options As New PromptDoubleOptions(vbCrLf & "DS> Percent Slope:")
            ' Zero is rejected, while negative values stay allowed, so a negative percent produces
            ' a point lower than the begin point.
            Options.AllowZero = False
            ' Defaults to the last percent saved under AppGenSet/PerSlp, or 10 when none is
            ' stored; an accepted value is saved back.
            Options.DefaultValue = RegGetValue("C3DTools", "AppGenSet", "PerSlp", 10.0)
            Options.UseDefaultValue = True
            Dim Result As PromptDoubleResult = ActEdt.GetDouble(Options)
            If Result.Status = PromptStatus.OK Then
                RegPutValue("C3DTools", "AppGenSet", "PerSlp", Result.Value)
                Dim Distance2D As Double = Distance(BegPoint.PntLoc, EndPoint.PntLoc, False)
                Dim NewSurvPoint As New SurveyPoint
                NewSurvPoint.Point = "<Auto>"
                ' The new point sits at the end pick's plan position; only its elevation is
                ' replaced on the next line.
                NewSurvPoint.Location = EndPoint.PntLoc
                ' Elevation is the begin elevation plus horizontal distance times percent/100:
                ' begin Z 100, 40 horizontal and 2.5 percent give 100 + 40 × 0.025 = 101.
                SetElevAbsolute(NewSurvPoint.Location, BegPoint.PntLoc.Z + (Distance2D * (Result.Value / 100)))
                ' Points.Add takes a list, so the single point is wrapped in a one-element list
                ' and checked the same way as the batch commands.
                Dim NewSurvPoints As New List(Of SurveyPoint)({NewSurvPoint})
                If Points.Add(NewSurvPoints, True, "").Count < NewSurvPoints.Count Then EchoString(ActEdt, "DS> Error Creating One or More Points !!!", True)
            End If
TheEnd:
            ActTrans.Commit()
        End Using

        ' Clears the line, arrow and dot drawn for the picks after the transaction, whether or not
        ' a point was created.
        DrawClear(ActEdt)

    End Sub

End Module
