' Adds Civil 3D point commands that ask the user for points, directions and distances, and then
' either create a new survey point or change existing points and their labels. The three
' intersection commands work the same way. They collect two inputs, solve for the intersection
' with PntIntDirDir, PntIntDirDis or PntIntDisDis, and show the inputs and candidate answers with
' DrawArrow, DrawDot, GrMarker and GrArrow. They may then ask for an elevation and a description,
' depending on the MapDefault flags, and pass a single SurveyPoint named by Points.GetNext to
' Points.Add. Leaders, LabelNear, List and NameNumber take their input from Points.SelectPoints
' and then move labels, dimension the points in nearest-neighbour order, echo coordinates, or copy
' values between point names and point numbers. Every command except LabelNear runs inside one
' transaction that is committed even when the user cancels part way.
Imports System.Drawing
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DataShortcuts

Partial Public Module PntCmdUtils

    '// Intersection Command Between Two Baselines
    '// The Selected Point Location will be used to Solve Comand
    Public Sub IsectBrgBrg()
        '// Set Command Help
        SetCommandHelp(ActEdt, "")

        '// Start a Transaction
        Using AcTrx As Transaction = ActDbs.TransactionManager.StartTransaction
            '// Get Base Point Location
            Dim AcRslValPikPnt As Points.PickPoint = Points.SelectPoint("DS> Base Point One:", Nothing)
            ' Each later prompt is nested inside the success branch of the one before it.
            ' Cancelling at any stage skips straight to the commit with nothing created.
            If AcRslValPikPnt.ValPik Then
                ' UseBasePoint draws a rubber band from the picked point while the user picks the
                ' angle. UseAngleBase False means the ANGBASE setting is not applied to the value
                ' returned.
                Dim StrEdtOpt As New PromptAngleOptions(vbCrLf & "DS> Direction One:") : StrEdtOpt.BasePoint = AcRslValPikPnt.PntLoc : StrEdtOpt.UseBasePoint = True : StrEdtOpt.UseAngleBase = False
                Dim StrEdtRsl As PromptDoubleResult = ActEdt.GetAngle(StrEdtOpt)
                If StrEdtRsl.Status = PromptStatus.OK Then
                    ' The angle from GetAngle goes through Math2Azimuth once. The converted value
                    ' is then used both for the preview arrow and for building the second point on
                    ' the line.
                    Dim sngAzmOne As Double = DotNetSupp.GenMath.Math2Azimuth(StrEdtRsl.Value)
                    DrawArrow(ActEdt, AcRslValPikPnt.PntLoc, sngAzmOne, 10)
                    Dim AcRslValPikTwo As Points.PickPoint = Points.SelectPoint("DS> Base Point Two:", Nothing)
                    If AcRslValPikTwo.ValPik Then
                        Dim StrEdtOptTwo As New PromptAngleOptions(vbCrLf & "DS> Direction Two:") : StrEdtOptTwo.BasePoint = AcRslValPikTwo.PntLoc : StrEdtOptTwo.UseBasePoint = True : StrEdtOptTwo.UseAngleBase = False
                        Dim StrEdtRslTwo As PromptDoubleResult = ActEdt.GetAngle(StrEdtOptTwo)
                        If StrEdtRslTwo.Status = PromptStatus.OK Then
                            Dim AcInsPntLoc As Point3d = Point3d.Origin
                            Dim sngMthAzmTwo As Double = DotNetSupp.GenMath.Math2Azimuth(StrEdtRslTwo.Value)
                            DrawArrow(ActEdt, AcRslValPikTwo.PntLoc, sngMthAzmTwo, 10)
                            ' Each direction becomes a line through two points: the base point and
                            ' a point 100 units along the converted direction.
                            Dim AcPolPntOne As Point3d = PntPolar(AcRslValPikPnt.PntLoc, sngAzmOne, 100, Double.MinValue)
                            Dim AcPolPntTwo As Point3d = PntPolar(AcRslValPikTwo.PntLoc, sngMthAzmTwo, 100, Double.MinValue)
                            ' Only a positive count from PntIntDirDir leads on to creating a point
                            ' at AcInsPntLoc. A zero result ends the command without any message.
                            If PntIntDirDir(AcRslValPikPnt.PntLoc, AcPolPntOne, AcRslValPikTwo.PntLoc, AcPolPntTwo, AcInsPntLoc) > 0 Then
                                '// Draw a Point Marker at Intersection
                                DrawDot(ActEdt, AcInsPntLoc, 10)
                                ' SrvPnt collects the elevation, description, name and coordinates
                                ' before it is handed to Points.Add.
                                Dim SrvPnt As New SurveyPoint
                                '// Add Point if in Parameter Mode
                                Dim AcSurPnt As List(Of SurveyPoint)
                                ' The elevation is asked for only when PntPmtElv is set. If that
                                ' prompt is cancelled, Elevation keeps whatever value the new
                                ' SurveyPoint started with, and the point is still created.
                                If (MapDefault.PntPmtElv = True) Then
                                    Dim AcEdtDblOpt As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Point Elevation:")
                                    Dim AcEdtDblRes As PromptDoubleResult = ActEdt.GetDouble(AcEdtDblOpt)
                                    If AcEdtDblRes.Status = PromptStatus.OK Then
                                        SrvPnt.Elevation = AcEdtDblRes.Value
                                    End If
                                End If
                                ' The description prompt follows the same pattern and is
                                ' controlled by PntPmtDes. Cancelling it leaves RawDescription
                                ' unset.
                                If (MapDefault.PntPmtDes = True) Then
                                    Dim AcEdtStrOpt = New PromptStringOptions(vbCrLf & "DS> Point Description:")
                                    Dim AcEdtStrRes As PromptResult = ActEdt.GetString(AcEdtStrOpt)
                                    If AcEdtStrRes.Status = PromptStatus.OK Then
                                        SrvPnt.RawDescription = AcEdtStrRes.StringResult
                                    End If
                                End If
                                '// Get New Points List
                                AcSurPnt = New List(Of SurveyPoint)
                                '// Add Point Properties
                                SrvPnt.Point = Points.GetNext().ToString
                                ' Northing is taken from the drawing Y coordinate and Easting from
                                ' X, so the two axes are swapped relative to the X,Y order.
                                SrvPnt.Northing = AcInsPntLoc.Y
                                SrvPnt.Easting = AcInsPntLoc.X
                                '// Add to List
                                AcSurPnt.Add(SrvPnt)
                                '// Setup Points
                                Dim AcCgoRes As List(Of SurveyPoint) = Points.Add(AcSurPnt, True, "")
                                ' Points.Add returns the points it created. A returned list
                                ' shorter than the one passed in is the only failure signal that
                                ' is checked.
                                If AcCgoRes.Count < AcSurPnt.Count Then EchoString(ActEdt, "DS> Error Creating One or More Points !!!", True)
                            End If
                        End If
                    End If
                End If
            End If
            '// Commit Transaction
            AcTrx.Commit()
        End Using

        ' DrawClear is called after the transaction block, so it runs on every path, including
        ' early cancels.
        DrawClear(ActEdt)
    End Sub

    '// Intersection Command Between One Baseline and One Point using Distance
    '// The Selected Point Location will be used to Solve Command
    Public Sub IsectBrgDis()
        '// Set Command Help
        SetCommandHelp(ActEdt, "")

        '// Start a Transaction
        Using AcTrx As Transaction = ActDbs.TransactionManager.StartTransaction
            '// Get Base Point Location
            Dim AcRslValBasPik As Points.PickPoint = Points.SelectPoint("DS> Base Point:", Nothing)
            ' An invalid pick ends the command with only the commit and DrawClear run.
            If AcRslValBasPik.ValPik Then
                Dim AcEdtAngOpt As New PromptAngleOptions(vbCrLf & "DS> Direction:") : AcEdtAngOpt.BasePoint = AcRslValBasPik.PntLoc : AcEdtAngOpt.UseBasePoint = True : AcEdtAngOpt.UseAngleBase = False
                Dim AcEdtAngRsl As PromptDoubleResult = ActEdt.GetAngle(AcEdtAngOpt)
                If AcEdtAngRsl.Status = PromptStatus.OK Then
                    ' The line direction is converted here once and reused for the arrow and for
                    ' the far point on the line.
                    Dim sngMthAzmRot As Double = DotNetSupp.GenMath.Math2Azimuth(AcEdtAngRsl.Value)
                    DrawArrow(ActEdt, AcRslValBasPik.PntLoc, sngMthAzmRot, 10)
                    '// Get Radial Point Location
                    Dim AcRslValRadPik As Points.PickPoint = Points.SelectPoint("DS> Radial Point:", Nothing)
                    ' The second input is a circle: a centre picked here and a radius asked for
                    ' next.
                    If AcRslValRadPik.ValPik Then
                        Dim AcEdtDblOpt As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Radial Distance:")
                        ' With a base point set, the distance can be typed or shown by dragging
                        ' from the radial point.
                        AcEdtDblOpt.UseBasePoint = True : AcEdtDblOpt.BasePoint = AcRslValRadPik.PntLoc
                        Dim AcEdtDblRes As PromptDoubleResult = ActEdt.GetDistance(AcEdtDblOpt)
                        ' AcCbn records whether a single intersection point was settled on. Only
                        ' then are the elevation, description and point creation steps run.
                        If AcEdtDblRes.Status = PromptStatus.OK Then
                            Dim SrvPnt As New SurveyPoint
                            Dim AcCbn As Boolean = False
                            Dim AcInsPntLoc As Point3d = Point3d.Origin
                            Dim AcRadPntOne As Point3d = Point3d.Origin, AcRadPntTwo As Point3d = Point3d.Origin

                            '// Draw a Point Marker at Base Radial Point
                            DrawDot(ActEdt, AcRslValRadPik.PntLoc, 10)
                            ' The second point of the line is placed 32000 units along the
                            ' direction, far beyond the 100 used in IsectBrgBrg.
                            Dim AcLinPnt As Point3d = PntPolar(AcRslValBasPik.PntLoc, sngMthAzmRot, 32000, Double.MinValue)
                            ' IntSol is the number of places where the line meets the circle. One
                            ' is used directly, two require a pick, and any other count ends in
                            ' the no-intersection message.
                            Dim IntSol As Integer = PntIntDirDis(AcRslValBasPik.PntLoc, AcLinPnt, AcRslValRadPik.PntLoc, AcEdtDblRes.Value, AcRadPntOne, AcRadPntTwo)
                            '// One Solution, Use Solution
                            If IntSol = 1 Then
                                '// Draw Direction Arrow
                                DrawArrow(ActEdt, AcRslValRadPik.PntLoc, Azimuth(AcRslValRadPik.PntLoc, AcRadPntOne), 10)
                                '// Set Solution Point
                                AcInsPntLoc = AcRadPntOne
                                '// Continue
                                AcCbn = True
                                '// Two Solutions, Get Closest to Hit Point
                            ElseIf IntSol = 2 Then
                                '// Draw Point One
                                GrMarker(AcRadPntOne, 1)
                                '// Draw Point Two
                                GrMarker(AcRadPntTwo, 1)
                                '// Draw Direction One
                                GrArrow(AcRslValRadPik.PntLoc, Azimuth(AcRslValRadPik.PntLoc, AcRadPntOne), 1)
                                ' Both candidates get a marker and an arrow from the radial point,
                                ' so the user can see which side to pick near.
                                GrArrow(AcRslValRadPik.PntLoc, Azimuth(AcRslValRadPik.PntLoc, AcRadPntTwo), 1)
                                '// Request a Pick Point Near Desired Intersection
                                ' // Get Pick Point
                                Dim AcRslValPikPnt As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Pick Near Desired Point:")
                                '// Check for Pick Response
                                Dim AcPkRslt As PromptPointResult = ActEdt.GetPoint(AcRslValPikPnt)
                                ' Cancelling the pick leaves AcCbn False, so no point is created.
                                If AcPkRslt.Status = PromptStatus.OK Then
                                    '// Get Nearest Intersection
                                    Dim AcProPntLoc As Object = IIf(Distance(AcPkRslt.Value, AcRadPntOne, False) <= Distance(AcPkRslt.Value, AcRadPntTwo, False), AcRadPntOne, AcRadPntTwo)
                                    '// Set Solution Point
                                    AcInsPntLoc = CType(AcProPntLoc, Point3d)
                                    '// Continue
                                    AcCbn = True
                                End If
                            Else
                                ' This message is echoed for every count other than 1 or 2,
                                ' including zero.
                                EchoString(ActEdt, "DS> No Intersection Found !!!", True)
                            End If
                            '// Continue Intersection Point Solution
                            If AcCbn Then
                                ' The rest of this branch repeats the point-building steps of
                                ' IsectBrgBrg, with the same optional prompts.
                                Dim AcSurPnt As List(Of SurveyPoint)
                                '// Get Point Elevation
                                If (MapDefault.PntPmtElv = True) Then
                                    ' This prompt appears only in parameter mode. A cancelled
                                    ' answer leaves the elevation unset without stopping point
                                    ' creation.
                                    Dim AcEdtElvOpt As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Point Elevation:")
                                    Dim AcEdtElvRes As PromptDoubleResult = ActEdt.GetDouble(AcEdtElvOpt)
                                    If AcEdtElvRes.Status = PromptStatus.OK Then
                                        SrvPnt.Elevation = AcEdtElvRes.Value
                                    End If
                                End If
                                '// Get Point Description
                                If (MapDefault.PntPmtDes = True) Then
                                    ' The description is asked for only when PntPmtDes is set. A
                                    ' cancel keeps the default description.
                                    Dim AcEdtStrOpt = New PromptStringOptions(vbCrLf & "DS> Point Description:")
                                    Dim AcEdtStrRes As PromptResult = ActEdt.GetString(AcEdtStrOpt)
                                    If AcEdtStrRes.Status = PromptStatus.OK Then
                                        SrvPnt.RawDescription = AcEdtStrRes.StringResult
                                    End If
                                End If
                                '// Get Next Point Name
                                AcSurPnt = New List(Of SurveyPoint)
                                ' Points.GetNext supplies the new point's name, converted to a
                                ' string.
                                SrvPnt.Point = Points.GetNext().ToString
                                SrvPnt.Northing = AcInsPntLoc.Y
                                ' X goes to Easting and Y to Northing, matching the other
                                ' intersection commands.
                                SrvPnt.Easting = AcInsPntLoc.X
                                '// Add to List
                                AcSurPnt.Add(SrvPnt)
                                '// Create Point
                                Dim AcCgoRes As List(Of SurveyPoint) = Points.Add(AcSurPnt, True, "")
                                ' Fewer returned points than were submitted means the single point
                                ' was not created.
                                If AcCgoRes.Count < AcSurPnt.Count Then EchoString(ActEdt, "DS> Error Creating Point !!!", True)
                            End If
                        End If
                    End If
                End If
            End If
            '// Commit Transaction
            AcTrx.Commit()
        End Using
        ' DrawClear runs after the transaction on all paths.
        DrawClear(ActEdt)
    End Sub

    '// Intersection Command Between Two Points Using Distance
    '// The Selected Point Locations will be used to Solve Command
    Public Sub IsectDisDis()
        '// Set Command Help
        SetCommandHelp(ActEdt, "")
        '// Start a Transaction
        Using AcTrx As Transaction = ActDbs.TransactionManager.StartTransaction
            '// Get Base Point Location
            Dim AcRslValBasPikOne As Points.PickPoint = Points.SelectPoint("DS> Base Point One:", Nothing)
            ' Each circle is a base point plus a distance dragged or typed from it. The two
            ' circles are then intersected.
            If AcRslValBasPikOne.ValPik Then
                Dim AcEdtDblOpt As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Distance One:")
                AcEdtDblOpt.UseBasePoint = True : AcEdtDblOpt.BasePoint = AcRslValBasPikOne.PntLoc
                ' Distance One is the radius of the first circle, centred on Base Point One.
                Dim AcEdtDblRes As PromptDoubleResult = ActEdt.GetDistance(AcEdtDblOpt)
                If AcEdtDblRes.Status = PromptStatus.OK Then
                    '// Get Second Base Point Location
                    Dim AcRslValBasPikTwo As Points.PickPoint = Points.SelectPoint("DS> Base Point Two:", Nothing)
                    ' The second circle is collected the same way, centred on Base Point Two.
                    If AcRslValBasPikTwo.ValPik Then
                        Dim AcEdtDblOptTwo As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Distance Two:")
                        AcEdtDblOptTwo.UseBasePoint = True : AcEdtDblOptTwo.BasePoint = AcRslValBasPikTwo.PntLoc
                        Dim AcEdtDblResTwo As PromptDoubleResult = ActEdt.GetDistance(AcEdtDblOptTwo)
                        If AcEdtDblResTwo.Status = PromptStatus.OK Then
                            ' Both candidate points are given values only by PntIntDisDis.
                            Dim AcRadPntOne As Point3d, AcRadPntTwo As Point3d
                            ' A True result is treated as two candidate intersections. False ends
                            ' with the no-intersection message.
                            If PntIntDisDis(AcRslValBasPikOne.PntLoc, AcEdtDblRes.Value, AcRslValBasPikTwo.PntLoc, AcEdtDblResTwo.Value, AcRadPntOne, AcRadPntTwo) = True Then
                                ' Both candidates are marked, and arrows are drawn from each
                                ' centre to each candidate: four arrows in total.
                                GrMarker(AcRadPntOne, 1)
                                GrMarker(AcRadPntTwo, 1)
                                ' // Draw Line One Point One
                                GrArrow(AcRslValBasPikOne.PntLoc, Azimuth(AcRslValBasPikOne.PntLoc, AcRadPntOne), 1)
                                ' These arrows from the first centre show the two rays of equal
                                ' length Distance One.
                                GrArrow(AcRslValBasPikOne.PntLoc, Azimuth(AcRslValBasPikOne.PntLoc, AcRadPntTwo), 1)
                                ' // Draw Line Two Point One
                                GrArrow(AcRslValBasPikTwo.PntLoc, Azimuth(AcRslValBasPikTwo.PntLoc, AcRadPntOne), 1)
                                ' These arrows from the second centre show the rays of length
                                ' Distance Two.
                                GrArrow(AcRslValBasPikTwo.PntLoc, Azimuth(AcRslValBasPikTwo.PntLoc, AcRadPntTwo), 1)
                                ' // Get Pick Point
                                Dim AcRslValPikPnt As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Pick Near Desired Point:")
                                ' // Check for Pick Response
                                Dim AcPkRslt As PromptPointResult = ActEdt.GetPoint(AcRslValPikPnt)
                                ' If this pick is cancelled, nothing is created and no message is
                                ' shown.
                                If AcPkRslt.Status = PromptStatus.OK Then
                                    ' // Get Point Insertion Point
                                    Dim SrvPnt As New SurveyPoint
                                    '// Get Nearest Intersection
                                    Dim AcProPntLoc As Object = IIf(Distance(AcPkRslt.Value, AcRadPntOne, False) <= Distance(AcPkRslt.Value, AcRadPntTwo, False), AcRadPntOne, AcRadPntTwo)
                                    ' IIf evaluates both arms and returns Object, so the chosen
                                    ' Point3d is converted back here. A tie in distance picks
                                    ' AcRadPntOne. For example, a pick 3 units from point one and
                                    ' 5 units from point two selects point one.
                                    Dim AcInsPntLoc As Point3d = CType(AcProPntLoc, Point3d)
                                    '// Add Point if in Parameter Mode
                                    Dim AcSurPnt As List(Of SurveyPoint)
                                    '// Get Point Elevation
                                    If (MapDefault.PntPmtElv = True) Then
                                        Dim AcEdtDblOptObj As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Point Elevation:")
                                        Dim AcEdtDblResObj As PromptDoubleResult = ActEdt.GetDouble(AcEdtDblOptObj)
                                        ' A cancelled elevation prompt leaves SrvPnt.Elevation
                                        ' unset.
                                        If AcEdtDblResObj.Status = PromptStatus.OK Then SrvPnt.Elevation = AcEdtDblResObj.Value
                                    End If
                                    '// Get Point Description
                                    If (MapDefault.PntPmtDes = True) Then
                                        Dim AcEdtStrOpt = New PromptStringOptions(vbCrLf & "DS> Point Description:")
                                        Dim AcEdtStrRes As PromptResult = ActEdt.GetString(AcEdtStrOpt)
                                        ' RawDescription is written only when a string was
                                        ' actually entered and accepted.
                                        If AcEdtStrRes.Status = PromptStatus.OK Then SrvPnt.RawDescription = AcEdtStrRes.StringResult
                                    End If
                                    '// Get Next Point Name
                                    AcSurPnt = New List(Of SurveyPoint)
                                    ' The new point is named from Points.GetNext, as in the other
                                    ' intersection commands.
                                    SrvPnt.Point = Points.GetNext().ToString
                                    SrvPnt.Northing = AcInsPntLoc.Y
                                    ' The chosen intersection's Y and X become Northing and
                                    ' Easting.
                                    SrvPnt.Easting = AcInsPntLoc.X
                                    '// Add to List
                                    AcSurPnt.Add(SrvPnt)
                                    '// Create Point
                                    Dim AcCgoRes As List(Of SurveyPoint) = Points.Add(AcSurPnt, True, "")
                                    ' A shorter result list from Points.Add is reported as a
                                    ' failure.
                                    If AcCgoRes.Count < AcSurPnt.Count Then EchoString(ActEdt, "DS> Error Creating Point !!!", True)
                                End If
                            Else
                                ' Reached when PntIntDisDis returns False.
                                EchoString(ActEdt, "DS> No Intersection Found !!!", True)
                            End If
                        End If
                    End If
                End If
            End If
            '// Commit Transaction
            AcTrx.Commit()
        End Using
        ' DrawClear is called after the transaction is disposed, whatever path was taken.
        DrawClear(ActEdt)
    End Sub


    ''' <summary>
    ''' Moves the labels of selected points, either by one shared offset or onto a circle around a
    ''' centre. It can optionally rotate each label to match the direction used.
    ''' </summary>
    Public Sub Leaders()
        '// Set Command Help
        SetCommandHelp(ActEdt, "")

        ' VarUseAli holds the on/off state for label rotation. It is read again from the registry
        ' on every pass of the loop, so a toggle saved on the previous pass is seen.
        Dim VarUseAli As Boolean
        Dim StrEdtRes As PromptResult

        '// Start a Transaction
        Using AcTrx As Transaction = ActDbs.TransactionManager.StartTransaction
            '// Echo Command Message
            EchoString(ActEdt, "DS> Select Points ...", True)

            ' With no points selected, the command does nothing apart from committing the
            ' transaction.
            Dim AcSrvPts As List(Of SurveyPoint) = Points.SelectPoints("")

            If AcSrvPts.Count > 0 Then
                Dim AcNxt As Boolean = False
                ' The loop only repeats after the Alignment keyword. Displacement and Radial set
                ' AcNxt even when their own prompts are cancelled, and a cancelled keyword prompt
                ' ends the loop too.
                Do Until AcNxt
                    ' The stored rotation option defaults to False when no registry value exists
                    ' yet.
                    VarUseAli = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "PntLeaCmd", "AliOpt", False)
                    Dim KeyOptAli As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Alignment [" & DotNetSupp.GenBoolean.ToString(VarUseAli, "On/Off") & "] Option:")
                    ' The default keyword is the last one saved under UseMth, or Radial if none
                    ' was saved.
                    KeyOptAli.Keywords.Add("Alignment") : KeyOptAli.Keywords.Add("Displacement") : KeyOptAli.Keywords.Add("Radial") : KeyOptAli.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "PntLeaCmd", "UseMth", "Radial")
                    StrEdtRes = ActEdt.GetKeywords(KeyOptAli)
                    If StrEdtRes.Status = PromptStatus.OK Then
                        '// Save Option
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", "PntLeaCmd", "UseMth", StrEdtRes.StringResult)
                        '// Respond to User Selection
                        Select Case StrEdtRes.StringResult.ToUpper
                            Case "ALIGNMENT"
                                ' Toggling flips the stored state and goes around the loop again.
                                ' The prompt then shows the new On/Off text.
                                VarUseAli = Not VarUseAli
                                DotNetSupp.GenRegistry.RegPutValue("C3DTools", "PntLeaCmd", "AliOpt", VarUseAli)
                            Case "DISPLACEMENT"
                                ' Displacement mode uses two free picks that define one vector.
                                ' This vector is applied to every selected point.
                                Dim StrEdtDisRes As PromptPointResult = ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> Base Point:"))
                                If StrEdtDisRes.Status = PromptStatus.OK Then
                                    Dim AcNgo As Double, AcDis As Double
                                    Dim AcCgoPnt As Point3d
                                    ' The displacement point is rubber-banded from the base point.
                                    Dim StrEdtDisOpt As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Displacement Point:") : StrEdtDisOpt.UseBasePoint = True : StrEdtDisOpt.BasePoint = StrEdtDisRes.Value
                                    Dim StrEdtDisRlt As PromptPointResult = ActEdt.GetPoint(StrEdtDisOpt)
                                    If StrEdtDisRlt.Status = PromptStatus.OK Then
                                        '// Test for Azimuth or Quadrant
                                        AcNgo = Azimuth(StrEdtDisRes.Value, StrEdtDisRlt.Value)
                                        ' The azimuth and distance are computed once. Each label
                                        ' is placed that far from its own point's Location, at the
                                        ' point's elevation. For example, picks at (0,0) and (3,4)
                                        ' move every label 5 units along the same bearing.
                                        ' Rotation is the converted azimuth when alignment is on,
                                        ' and zero otherwise.
                                        AcDis = Distance(StrEdtDisRes.Value, StrEdtDisRlt.Value, False)
                                        '// Loop to Next Point
                                        For Each AcSrvPnt As SurveyPoint In AcSrvPts
                                            '// Get Label Location
                                            AcCgoPnt = PntPolar(AcSrvPnt.Location, AcNgo, AcDis, AcSrvPnt.Elevation)
                                            '// Set Insertion Point and Rotation
                                            Points.SetLabelParm(AcSrvPnt, AcCgoPnt, CType(IIf(VarUseAli, DotNetSupp.GenMath.Azimuth2Math(AcNgo), 0.0), Double))
                                        Next
                                    End If
                                End If
                                ' The loop ends here whether or not the displacement prompts
                                ' succeeded.
                                AcNxt = True
                            Case "RADIAL"
                                ' Radial mode places each label on a circle around this centre,
                                ' along the bearing from the centre toward that point.
                                Dim StrEdtRadRes As PromptPointResult = ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> Center Point:"))
                                If StrEdtRadRes.Status = PromptStatus.OK Then
                                    Dim AcNgo As Double
                                    Dim AcCgoPnt As Point3d
                                    ' Zero and negative radii are rejected by the prompt itself,
                                    ' so the radius is always positive.
                                    Dim StrEdtRadOpt As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Radius Distance:") : StrEdtRadOpt.AllowZero = False : StrEdtRadOpt.AllowNegative = False : StrEdtRadOpt.UseBasePoint = True : StrEdtRadOpt.BasePoint = StrEdtRadRes.Value
                                    Dim StrEdtRadRlt As PromptDoubleResult = ActEdt.GetDistance(StrEdtRadOpt)
                                    ' The azimuth is worked out per point. For example, with
                                    ' radius 4 and a point 10 units from the centre, the label
                                    ' lands 4 units from the centre on the line toward the point.
                                    If StrEdtRadRlt.Status = PromptStatus.OK Then
                                        '// Loop to Next Point
                                        For Each AcSrvPnt As SurveyPoint In AcSrvPts
                                            '// Test for Azimuth or Quadrant
                                            AcNgo = Azimuth(StrEdtRadRes.Value, AcSrvPnt.Location)
                                            '// Get Label Location
                                            AcCgoPnt = PntPolar(StrEdtRadRes.Value, AcNgo, StrEdtRadRlt.Value, AcSrvPnt.Elevation)
                                            '// Set Insertion Point and Rotation
                                            Points.SetLabelParm(AcSrvPnt, AcCgoPnt, CType(IIf(VarUseAli, DotNetSupp.GenMath.Azimuth2Math(AcNgo), 0.0), Double))
                                        Next
                                    End If
                                End If
                                ' Radial mode also ends the loop whether or not its prompts
                                ' succeeded.
                                AcNxt = True
                        End Select
                    Else
                        ' A cancelled or failed keyword prompt stops the command.
                        AcNxt = True
                    End If
                Loop
            End If
            '// Commit Transaction
            AcTrx.Commit()
        End Using
    End Sub

    '// Labels Points with Sequence of Distances in Drawing
    Public Sub LabelNear()
        '// Set Command Help
        SetCommandHelp(ActEdt, "")

        '// Setup Points
        Dim AcSurPtSet = Points.SelectPoints("")
        '// Only Proceed if Points Exist
        If AcSurPtSet.Count > 0 Then
            ' The picked point only decides where the chain starts: the first point is the
            ' selected point nearest to this pick.
            Dim AcEdtOpt As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Pick Near Starting Point: ")
            Dim AcEdtRes As PromptPointResult = ActEdt.GetPoint(AcEdtOpt)
            If AcEdtRes.Status = PromptStatus.OK Then
                '// Display Distances in Order
                Dim AcDisPntCol As New List(Of Point3d), AcOldPnt As Point3d = AcEdtRes.Value
                ' AcIes records the indices already visited, so each selected point enters the
                ' chain once.
                Dim AcCbn As Boolean = False, AcIes As New List(Of Integer)
                Do Until AcCbn
                    ' The best-so-far values are reset on each pass. Starting from Double.MaxValue
                    ' means any unvisited point beats the initial value.
                    Dim AcIeMem As Integer = -1, AcIieMem As Double = Double.MaxValue, AcPntMem As Point3d
                    ' Each pass scans all points, so building the chain does work that grows with
                    ' the square of the number of points.
                    For I1 As Integer = 0 To AcSurPtSet.Count - 1
                        '// Get Point
                        If Not AcIes.Contains(I1) Then
                            Dim AcSrvPnt As SurveyPoint = AcSurPtSet.Item(I1)
                            ' The distance is measured from the last chained location, not from
                            ' the starting pick, after the first pass.
                            Dim AcIie As Double = AcOldPnt.DistanceTo(AcSrvPnt.Location, False)
                            ' The strict less-than keeps the lower index when two points are
                            ' equally near.
                            If AcIie < AcIieMem Then
                                AcPntMem = AcSrvPnt.Location
                                AcIeMem = I1
                                AcIieMem = AcIie
                            End If
                        End If
                    Next
                    ' An index of -1 means every point is already visited, which ends the loop.
                    ' For example, from a pick near A(0,0) with C(1,0) and B(5,0), the order is A,
                    ' C, B.
                    If AcIeMem > -1 Then
                        AcIes.Add(AcIeMem)
                        AcDisPntCol.Add(AcPntMem)
                        AcOldPnt = AcPntMem
                    Else
                        AcCbn = True
                    End If
                Loop
                ' At least two points are needed for a dimension. With one point, nothing is
                ' drawn.
                If AcDisPntCol.Count > 1 Then
                    '// Loop To Next Point
                    Using Trx As Transaction = ActDbs.TransactionManager.StartTransaction
                        ' Model space is opened for write so that AddDimAli can append the
                        ' dimensions.
                        Dim AcBlkRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                        ' Each consecutive pair in the chain gets one aligned dimension, so n
                        ' points give n-1 dimensions.
                        For AcIns As Integer = 0 To AcDisPntCol.Count - 2
                            Dim AcIns2 As Integer = AcIns + 1
                            '// Dimension the Distance
                            Dim AcAliDim As AlignedDimension = AddDimAli(AcBlkRec, AcDisPntCol.Item(AcIns), AcDisPntCol.Item(AcIns2), "")
                            ' Dimse1 and Dimse2 suppress both extension lines. Dimtih and Dimtoh
                            ' False keep the text aligned with the dimension line instead of
                            ' horizontal.
                            AcAliDim.Dimse1 = True : AcAliDim.Dimse2 = True : AcAliDim.Dimtih = False : AcAliDim.Dimtoh = False
                        Next
                        ' The dimensions are kept only when this commit runs.
                        Trx.Commit()
                    End Using
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Echoes one line per selected point with its name, northing, easting, elevation and full
    ''' description.
    ''' </summary>
    Public Sub List()
        '// Set Command Help
        SetCommandHelp(ActEdt, "")

        '// Start a Transaction
        Using AcTrx As Transaction = ActDbs.TransactionManager.StartTransaction
            '// Get Point Set
            Dim AcSrvPtSet = Points.SelectPoints("")
            ' An empty selection prints nothing.
            If AcSrvPtSet.Count > 0 Then
                ' The number of decimal places comes from the LUPREC system variable, converted to
                ' a format string by FormatStr. All three coordinates use that same format.
                Dim VarCdnFmt As String = DotNetSupp.GenFormat.FormatStr(CType(Core.Application.GetSystemVariable("LUPREC"), Integer), True)
                For Each SrvPnt As SurveyPoint In AcSrvPtSet
                    ' The fields are separated by two spaces, with northing placed before easting.
                    EchoString(ActEdt, String.Format("{0}  {1}  {2}  {3}  {4}", SrvPnt.Point, SrvPnt.Northing.ToString(VarCdnFmt), SrvPnt.Easting.ToString(VarCdnFmt), SrvPnt.Elevation.ToString(VarCdnFmt), SrvPnt.FullDescription), True)
                Next
            End If
            '// Commit Transaction
            AcTrx.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Copies between point names and point numbers for the selected points, in the direction
    ''' chosen by keyword.
    ''' </summary>
    Public Sub NameNumber()
        '// Set Command Help
        SetCommandHelp(ActEdt, "")

        '// Start a Transaction
        Using AcTrx As Transaction = ActDbs.TransactionManager.StartTransaction
            '// Select the Points
            EchoString(ActEdt, "DS> Select Points ...", True)
            ' The command does nothing when no points are selected.
            Dim AcSrvPts As List(Of SurveyPoint) = Points.SelectPoints("")
            If AcSrvPts.Count > 0 Then
                '// Get Keyword Options
                Dim AcEdtKeyOpt As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Transfer To:")
                ' Numbers means the number is set from the name.
                AcEdtKeyOpt.Keywords.Add("Numbers")
                ' The capital A in nAmes makes A its shortcut letter, since N is already taken by
                ' Numbers.
                AcEdtKeyOpt.Keywords.Add("nAmes")
                ' The last choice saved under UseMth becomes the default, falling back to Numbers.
                AcEdtKeyOpt.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "PntNamNum", "UseMth", "Numbers")
                Dim AcEdtKeyRes As PromptResult = ActEdt.GetKeywords(AcEdtKeyOpt)
                If AcEdtKeyRes.Status = PromptStatus.OK Then
                    '// Save Option
                    DotNetSupp.GenRegistry.RegPutValue("C3DTools", "PntNamNum", "UseMth", AcEdtKeyRes.StringResult)
                    ' The comparison is case-sensitive, so the cases must match the keyword
                    ' spellings exactly as they were added.
                    Select Case AcEdtKeyRes.StringResult
                        Case "Numbers"
                            '// Get Point Set
                            For Each AcSrvPnt As SurveyPoint In AcSrvPts
                                ' Each point is opened for write through this transaction. The
                                ' changes last only if the commit below runs.
                                Dim AcCgoPnt As CogoPoint = AcSrvPnt.ObjectId.GetObject(OpenMode.ForWrite)
                                If IsNumeric(AcCgoPnt.PointName) Then
                                    ' Only names that pass IsNumeric and contain no period are
                                    ' converted. For example, "105" becomes 105, while "12.5" and
                                    ' "A1" are left unchanged.
                                    If AcCgoPnt.PointName.Contains(".") = False Then
                                        Try
                                            ' Any exception when assigning the number is reported,
                                            ' and the loop moves on to the next point.
                                            AcCgoPnt.PointNumber = DotNetSupp.GenStrings.ToInteger(AcCgoPnt.PointName)
                                        Catch AcExp As Exception
                                            ' The message repeats the ToInteger conversion to show
                                            ' which number was attempted.
                                            EchoString(ActEdt, "DS> Error Setting Number to " & DotNetSupp.GenStrings.ToInteger(AcCgoPnt.PointName).ToString, True)
                                        End Try
                                    End If
                                End If
                            Next
                        ' Names mode writes each point's number, as text, into its name.
                        Case "nAmes"
                            For Each AcSrvPnt As SurveyPoint In AcSrvPts
                                Dim AcCgoPnt As CogoPoint = AcSrvPnt.ObjectId.GetObject(OpenMode.ForWrite)
                                Try
                                    ' A failed rename is reported, and the remaining points are
                                    ' still processed.
                                    AcCgoPnt.PointName = AcCgoPnt.PointNumber.ToString
                                Catch AcExp As Exception
                                    ' The message shows the number that could not be used as a
                                    ' name.
                                    EchoString(ActEdt, "DS> Error Setting Name to " & AcCgoPnt.PointNumber.ToString, True)
                                End Try
                            Next
                    End Select
                End If
            End If
            '// Commit Transaction
            AcTrx.Commit()
        End Using
    End Sub
End Module
