' Interactive commands that turn editor picks into new survey points, move point labels, chain
' dimensions between points and echo point data. The four intersection commands share one flow.
' Inside a transaction, each prompt is nested under the success of the one before it and temporary
' graphics are drawn along the way. The intersection comes from SupExtMath, optional elevation and
' description prompts follow the MapDefault flags, and a single point numbered by Points.GetNext
' is sent to Points.Add. A cancelled prompt skips the remaining steps, but the transaction is
' still committed, and DrawClear runs after it is disposed.
#If CIVIL2013 Then
Imports Autodesk.Aec
Imports Autodesk.Aec.Land
Imports Autodesk.Aec.DatabaseServices
Imports Autodesk.Aec.Land.DatabaseServices
Imports Autodesk.Aec.PropertyData.DatabaseServices
#End If

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Imports DotNetSupp

Partial Public Module PntCmdUtils
  '
  'point utilities number five
  '
  Public Sub Isect4Points()
    Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '
    Using lTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      ' Each pick is checked through ValPik before the next prompt is shown, so a cancelled pick
      ' ends the command without creating anything.
      Dim lPbx1 As Points.PickPoint = Points.SelectPoint("DS> Base Point One:", Nothing)
      If lPbx1.ValPik Then
        ' The first pick's location is passed into the ending pick, pairing the two picks as one
        ' line.
        Dim lPex1 As Points.PickPoint = Points.SelectPoint("DS> Ending Point One:", lPbx1.PntLoc)
        If lPex1.ValPik Then
          ' The drawn line stays visible while the second line is picked and is removed only by
          ' the DrawClear call after the transaction.
          Call SupExtEditor.DrawLine(SupExtEditor.ActEdt, lPbx1.PntLoc, lPex1.PntLoc, 1)
          Dim lPbx2 As Points.PickPoint = Points.SelectPoint("DS> Base Point Two:", Nothing)
          If lPbx2.ValPik Then
            Dim lPex2 As Points.PickPoint = Points.SelectPoint("DS> Ending Point Two:", lPbx2.PntLoc)
            If lPex2.ValPik Then
              Call SupExtEditor.DrawLine(SupExtEditor.ActEdt, lPbx2.PntLoc, lPex2.PntLoc, 1)
              '
              Dim lIsect As Point3d
              ' A positive return means lIsect was filled through its ByRef argument. Any other
              ' return falls straight through to the commit, with no message and no point.
              If SupExtMath.PntIntDirDir(lPbx1.PntLoc, lPex1.PntLoc, lPbx2.PntLoc, lPex2.PntLoc, lIsect) > 0 Then
                ' The dot is drawn before the elevation and description prompts so the user can
                ' see where the new point will land while answering them.
                Call SupExtEditor.DrawDot(SupExtEditor.ActEdt, lIsect, 10)
                '
                Dim lSvyPnt As SurveyPoint = New SurveyPoint
                ' A cancelled elevation prompt leaves the new point's Elevation untouched by this
                ' routine, and the description prompt below behaves the same way.
                If MapDefault.PntPmtElv Then
                  Dim lPdo As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Point Elevation:")
                  Dim lPdr As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(lPdo)
                  If lPdr.Status = PromptStatus.OK Then lSvyPnt.Elevation = lPdr.Value
                End If
                If MapDefault.PntPmtDes Then
                  Dim lPso As PromptStringOptions = New PromptStringOptions(vbCrLf & "DS> Point Description:")
                  Dim lPsr As PromptResult = SupExtEditor.ActEdt.GetString(lPso)
                  If lPsr.Status = PromptStatus.OK Then lSvyPnt.RawDescription = lPsr.StringResult
                End If
                '
                Dim lSvpLst As List(Of SurveyPoint) = New List(Of SurveyPoint)
                ' The point number is taken from Points.GetNext just before adding. Northing takes
                ' the Y coordinate and Easting takes X, and the Z of the intersection is not used.
                lSvyPnt.Point = Points.GetNext().ToString
                lSvyPnt.Northing = lIsect.Y
                lSvyPnt.Easting = lIsect.X
                lSvpLst.Add(lSvyPnt)
                ' Points.Add returns a collection of what it created. A count below the number
                ' submitted (here one) is reported as a failure.
                If Points.Add(lSvpLst, True, "").Count < lSvpLst.Count Then
                  Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Creating One or More Points !!!", True)
                End If
              End If
            End If
          End If
        End If
      End If
      '
      lTrans.Commit()
    End Using
    '
    Call SupExtEditor.DrawClear(SupExtEditor.ActEdt)
  End Sub
  '
  Public Sub IsectBrgBrg()
    Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '
    Using lTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      Dim lPbx1 As Points.PickPoint = Points.SelectPoint("DS> Base Point One:", Nothing)
      If lPbx1.ValPik Then
        Dim lRo1 As PromptAngleOptions = New PromptAngleOptions(vbCrLf & "DS> Direction One:")
        lRo1.BasePoint = lPbx1.PntLoc
        lRo1.UseBasePoint = True
        ' With UseAngleBase off the returned value is a plain math angle, which Math2Azimuth
        ' converts into the azimuth that DrawArrow and PntPolar take.
        lRo1.UseAngleBase = False
        Dim lRr1 As PromptDoubleResult = SupExtEditor.ActEdt.GetAngle(lRo1)
        If lRr1.Status = PromptStatus.OK Then
          Dim lAzm1 As Double = GenMath.Math2Azimuth(lRr1.Value)
          Call SupExtEditor.DrawArrow(SupExtEditor.ActEdt, lPbx1.PntLoc, lAzm1, 10)
          '
          Dim lPbx2 As Points.PickPoint = Points.SelectPoint("DS> Base Point Two:", Nothing)
          If lPbx2.ValPik Then
            Dim lRo2 As PromptAngleOptions = New PromptAngleOptions(vbCrLf & "DS> Direction Two:")
            lRo2.BasePoint = lPbx2.PntLoc
            lRo2.UseBasePoint = True
            lRo2.UseAngleBase = False
            Dim lRr2 As PromptDoubleResult = SupExtEditor.ActEdt.GetAngle(lRo2)
            If lRr2.Status = PromptStatus.OK Then
              ' Unlike Isect4Points, the result is preset to the origin before PntIntDirDir is
              ' asked to fill it.
              Dim lIsect As Point3d : lIsect = Point3d.Origin
              Dim lAzm2 As Double = GenMath.Math2Azimuth(lRr2.Value)
              Call SupExtEditor.DrawArrow(SupExtEditor.ActEdt, lPbx2.PntLoc, lAzm2, 10)
              '
              Dim lEnd1 As Point3d = SupExtMath.PntPolar(lPbx1.PntLoc, lAzm1, 100, Double.MinValue)
              Dim lEnd2 As Point3d = SupExtMath.PntPolar(lPbx2.PntLoc, lAzm2, 100, Double.MinValue)
              ' As in Isect4Points, a non-positive result creates nothing and shows no message.
              If SupExtMath.PntIntDirDir(lPbx1.PntLoc, lEnd1, lPbx2.PntLoc, lEnd2, lIsect) > 0 Then
                Call SupExtEditor.DrawDot(SupExtEditor.ActEdt, lIsect, 10)
                '
                Dim lSvyPnt As SurveyPoint = New SurveyPoint
                If MapDefault.PntPmtElv Then
                  Dim lPdo As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Point Elevation:")
                  Dim lPdr As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(lPdo)
                  If lPdr.Status = PromptStatus.OK Then lSvyPnt.Elevation = lPdr.Value
                End If
                If MapDefault.PntPmtDes Then
                  Dim lPso As PromptStringOptions = New PromptStringOptions(vbCrLf & "DS> Point Description:")
                  Dim lPsr As PromptResult = SupExtEditor.ActEdt.GetString(lPso)
                  If lPsr.Status = PromptStatus.OK Then lSvyPnt.RawDescription = lPsr.StringResult
                End If
                '
                Dim lSvpLst As List(Of SurveyPoint) = New List(Of SurveyPoint)
                lSvyPnt.Point = Points.GetNext().ToString
                lSvyPnt.Northing = lIsect.Y
                lSvyPnt.Easting = lIsect.X
                lSvpLst.Add(lSvyPnt)
                ' This failure check is the same as in Isect4Points: fewer points returned than
                ' submitted.
                If Points.Add(lSvpLst, True, "").Count < lSvpLst.Count Then
                  Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Creating One or More Points !!!", True)
                End If
              End If
            End If
          End If
        End If
      End If
      '
      lTrans.Commit()
    End Using
    '
    Call SupExtEditor.DrawClear(SupExtEditor.ActEdt)
  End Sub
  '
  Public Sub IsectBrgDis()
    Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '
    Using lTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      Dim lPbx1 As Points.PickPoint = Points.SelectPoint("DS> Base Point:", Nothing)
      If lPbx1.ValPik Then
        Dim lRo1 As PromptAngleOptions = New PromptAngleOptions(vbCrLf & "DS> Direction:")
        lRo1.BasePoint = lPbx1.PntLoc
        lRo1.UseBasePoint = True
        lRo1.UseAngleBase = False
        Dim lRr1 As PromptDoubleResult = SupExtEditor.ActEdt.GetAngle(lRo1)
        If lRr1.Status = PromptStatus.OK Then
          Dim lAzm1 As Double = GenMath.Math2Azimuth(lRr1.Value)
          Call SupExtEditor.DrawArrow(SupExtEditor.ActEdt, lPbx1.PntLoc, lAzm1, 10)
          '
          Dim lPbx2 As Points.PickPoint = Points.SelectPoint("DS> Radial Point:", Nothing)
          If lPbx2.ValPik Then
            ' The radial distance is measured from the second pick, so the new point must lie at
            ' that distance from the radial point and also on the direction from the base point.
            Dim lRo2 As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Radial Distance:")
            lRo2.UseBasePoint = True
            lRo2.BasePoint = lPbx2.PntLoc
            Dim lRr2 As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(lRo2)
            If lRr2.Status = PromptStatus.OK Then
              Dim lSvyPnt As SurveyPoint = New SurveyPoint
              ' lValSvy becomes True only once a location has been settled, so a missing
              ' intersection or a cancelled choice skips the prompts and creates nothing.
              Dim lValSvy As Boolean = False
              Call SupExtEditor.DrawDot(SupExtEditor.ActEdt, lPbx2.PntLoc, 10)
              '
              Dim lEnd1 As Point3d = SupExtMath.PntPolar(lPbx1.PntLoc, lAzm1, 32000, Double.MinValue)
              Dim lIsect1 As Point3d, lIsect2 As Point3d
              ' The return value is taken as the number of solutions. With 1, only lIsect1 is
              ' used; with 2, both are offered to the user; any other value is treated as no
              ' intersection.
              Dim lRetPic As Integer = SupExtMath.PntIntDirDis(lPbx1.PntLoc, lEnd1, lPbx2.PntLoc, lRr2.Value, lIsect1, lIsect2)
              Dim lPntLoc As Point3d
              If lRetPic = 1 Then
                ' With a single solution no choice is needed, and the arrow from the radial point
                ' shows the chosen result.
                Call SupExtEditor.DrawArrow(SupExtEditor.ActEdt, lPbx2.PntLoc, SupExtMath.Azimuth(lPbx2.PntLoc, lIsect1), 10)
                lPntLoc = lIsect1
                lValSvy = True
              ElseIf lRetPic = 2 Then
                ' Both candidates are marked and arrowed from the radial point so the user can see
                ' them before picking near one.
                Call SupExtEditor.GrMarker(lIsect1, 1)
                Call SupExtEditor.GrMarker(lIsect2, 1)
                '
                Call SupExtEditor.GrArrow(lPbx2.PntLoc, SupExtMath.Azimuth(lPbx2.PntLoc, lIsect1), 1)
                Call SupExtEditor.GrArrow(lPbx2.PntLoc, SupExtMath.Azimuth(lPbx2.PntLoc, lIsect2), 1)
                '
                Dim lPko As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Pick Near Desired Point:")
                Dim lPkr As PromptPointResult = SupExtEditor.ActEdt.GetPoint(lPko)
                If lPkr.Status = PromptStatus.OK Then
                  ' The candidate closer to the pick wins, and a tie goes to lIsect1. For example,
                  ' with a pick at (0,0), lIsect1 at (3,4) at distance 5 and lIsect2 at (6,8) at
                  ' distance 10, lIsect1 is chosen.
                  lPntLoc = IIf(SupExtMath.Distance(lPkr.Value, lIsect1, False) <= SupExtMath.Distance(lPkr.Value, lIsect2, False), lIsect1, lIsect2)
                  lValSvy = True
                End If
              Else
                ' lValSvy stays False here, so the block below is skipped.
                Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Intersection Found !!!", True)
              End If
              '
              If lValSvy Then
                If MapDefault.PntPmtElv Then
                  Dim lPdo As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Point Elevation:")
                  Dim lPdr As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(lPdo)
                  If lPdr.Status = PromptStatus.OK Then lSvyPnt.Elevation = lPdr.Value
                End If
                If MapDefault.PntPmtDes Then
                  Dim lPso As PromptStringOptions = New PromptStringOptions(vbCrLf & "DS> Point Description:")
                  Dim lPsr As PromptResult = SupExtEditor.ActEdt.GetString(lPso)
                  If lPsr.Status = PromptStatus.OK Then lSvyPnt.RawDescription = lPsr.StringResult
                End If
                '
                Dim lSvpLst As List(Of SurveyPoint) = New List(Of SurveyPoint)
                ' Only X and Y of the chosen location are stored. The elevation comes from the
                ' prompt above, if it was shown and answered.
                lSvyPnt.Point = Points.GetNext().ToString
                lSvyPnt.Northing = lPntLoc.Y
                lSvyPnt.Easting = lPntLoc.X
                lSvpLst.Add(lSvyPnt)
                If Points.Add(lSvpLst, True, "").Count < lSvpLst.Count Then
                  Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Creating Point !!!", True)
                End If
              End If
            End If
          End If
        End If
      End If
      '
      lTrans.Commit()
    End Using
    '
    Call SupExtEditor.DrawClear(SupExtEditor.ActEdt)
  End Sub
  '
  Public Sub IsectDisDis()
    Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '
    Using lTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      Dim lPbx1 As Points.PickPoint = Points.SelectPoint("DS> Base Point One:", Nothing)
      If lPbx1.ValPik Then
        ' The first distance is measured from the first base point, and the second distance from
        ' the second.
        Dim lRo1 As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Distance One:")
        lRo1.UseBasePoint = True
        lRo1.BasePoint = lPbx1.PntLoc
        Dim lRr1 As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(lRo1)
        If lRr1.Status = PromptStatus.OK Then
          Dim lPbx2 As Points.PickPoint = Points.SelectPoint("DS> Base Point Two:", Nothing)
          If lPbx2.ValPik Then
            Dim lRo2 As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Distance Two:")
            lRo2.UseBasePoint = True
            lRo2.BasePoint = lPbx2.PntLoc
            Dim lRr2 As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(lRo2)
            If lRr2.Status = PromptStatus.OK Then
              Dim lIsect1 As Point3d, lIsect2 As Point3d
              ' A False return prints the message below. For example, bases 10 units apart with
              ' distances 3 and 4 have no common point.
              If SupExtMath.PntIntDisDis(lPbx1.PntLoc, lRr1.Value, lPbx2.PntLoc, lRr2.Value, lIsect1, lIsect2) Then
                ' Both candidates are marked, and each base point gets an arrow toward each of
                ' them, so four arrows show how the two distances meet.
                Call SupExtEditor.GrMarker(lIsect1, 1)
                Call SupExtEditor.GrMarker(lIsect2, 1)
                '
                Call SupExtEditor.GrArrow(lPbx1.PntLoc, SupExtMath.Azimuth(lPbx1.PntLoc, lIsect1), 1)
                Call SupExtEditor.GrArrow(lPbx1.PntLoc, SupExtMath.Azimuth(lPbx1.PntLoc, lIsect2), 1)
                Call SupExtEditor.GrArrow(lPbx2.PntLoc, SupExtMath.Azimuth(lPbx2.PntLoc, lIsect1), 1)
                Call SupExtEditor.GrArrow(lPbx2.PntLoc, SupExtMath.Azimuth(lPbx2.PntLoc, lIsect2), 1)
                '
                Dim lPko As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Pick Near Desired Point:")
                Dim lPkr As PromptPointResult = SupExtEditor.ActEdt.GetPoint(lPko)
                If lPkr.Status = PromptStatus.OK Then
                  Dim lSvyPnt As SurveyPoint : lSvyPnt = New SurveyPoint
                  ' The same nearest-to-pick rule as in IsectBrgDis applies, and ties go to
                  ' lIsect1.
                  Dim lPntLoc As Point3d = IIf(SupExtMath.Distance(lPkr.Value, lIsect1, False) <= SupExtMath.Distance(lPkr.Value, lIsect2, False), lIsect1, lIsect2)
                  If MapDefault.PntPmtElv Then
                    Dim lPdo As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Point Elevation:")
                    Dim lPdr As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(lPdo)
                    If lPdr.Status = PromptStatus.OK Then lSvyPnt.Elevation = lPdr.Value
                  End If
                  If MapDefault.PntPmtDes Then
                    Dim lPso As PromptStringOptions = New PromptStringOptions(vbCrLf & "DS> Point Description:")
                    Dim lPsr As PromptResult = SupExtEditor.ActEdt.GetString(lPso)
                    If lPsr.Status = PromptStatus.OK Then lSvyPnt.RawDescription = lPsr.StringResult
                  End If
                  '
                  Dim lSvpLst As List(Of SurveyPoint) = New List(Of SurveyPoint)
                  lSvyPnt.Point = Points.GetNext().ToString
                  lSvyPnt.Northing = lPntLoc.Y
                  lSvyPnt.Easting = lPntLoc.X
                  lSvpLst.Add(lSvyPnt)
                  ' A cancelled choice pick skips this whole block, so no point number is consumed
                  ' from GetNext.
                  If Points.Add(lSvpLst, True, "").Count < lSvpLst.Count Then
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Creating Point !!!", True)
                  End If
                End If
              Else
                Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Intersection Found !!!", True)
              End If
            End If
          End If
        End If
      End If
      '
      lTrans.Commit()
    End Using
    '
    Call SupExtEditor.DrawClear(SupExtEditor.ActEdt)
  End Sub
  '
  Public Sub Leaders()
    Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '
    Using lTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Points ...", True)
      '
      Dim lSvyLst As List(Of SurveyPoint) = Points.SelectPoints("")
      If lSvyLst.Count > 0 Then
        Dim lEndPic As Boolean = False
        ' The loop repeats only after the Alignment toggle. Both placement methods and a failed
        ' keyword prompt end it.
        While lEndPic = False
          ' The alignment flag is read from the registry on every pass, so the value saved by the
          ' toggle below is what the next prompt shows.
          Dim lAliOpt As Boolean = CBool(GenRegistry.RegGetValue("C3DTools", "PntLeaCmd", "AliOpt", False))
          '
          Dim lPko As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Alignment [" & GenBoolean.ToString(lAliOpt, "On/Off") & "] Option:")
          lPko.Keywords.Add("Alignment")
          lPko.Keywords.Add("Displacement")
          lPko.Keywords.Add("Radial")
          ' The default keyword is the last method saved at the line after the prompt. Choosing
          ' Alignment also stores "Alignment", so it becomes the default next time.
          lPko.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", "PntLeaCmd", "UseMth", "Radial"))
          Dim lPkr As PromptResult = SupExtEditor.ActEdt.GetKeywords(lPko)
          If lPkr.Status = PromptStatus.OK Then
            ' The chosen keyword is saved before it is acted on, so it persists even if the
            ' following point prompts are cancelled.
            GenRegistry.RegPutValue("C3DTools", "PntLeaCmd", "UseMth", lPkr.StringResult)
            '
            Select Case lPkr.StringResult.ToUpper
              Case "ALIGNMENT"
                lAliOpt = Not lAliOpt
                GenRegistry.RegPutValue("C3DTools", "PntLeaCmd", "AliOpt", lAliOpt)
              Case "DISPLACEMENT"
                Dim lCro As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Base Point:")
                Dim lCrr As PromptPointResult = SupExtEditor.ActEdt.GetPoint(lCro)
                If lCrr.Status = PromptStatus.OK Then
                  Dim lPpo As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Displacement Point:")
                  lPpo.UseBasePoint = True
                  lPpo.BasePoint = lCrr.Value
                  Dim lPpr As PromptPointResult = SupExtEditor.ActEdt.GetPoint(lPpo)
                  If lPpr.Status = PromptStatus.OK Then
                    ' One offset, made of the bearing and distance from base to displacement
                    ' point, is applied to every selected point. For example, base (0,0) and
                    ' displacement (0,10) move each label 10 units the same way, each keeping its
                    ' point's elevation.
                    Dim lAzm As Double = SupExtMath.Azimuth(lCrr.Value, lPpr.Value)
                    Dim lDis As Double = SupExtMath.Distance(lCrr.Value, lPpr.Value, False)
                    For Each lSvyPnt As SurveyPoint In lSvyLst
                      Dim lPntLoc As Point3d = SupExtMath.PntPolar(lSvyPnt.Location, lAzm, lDis, lSvyPnt.Elevation)
                      ' With alignment on, the label is rotated to the math angle of the offset
                      ' bearing; otherwise it gets a rotation of 0.
                      Call Points.SetLabelParm(lSvyPnt, lPntLoc, CDbl(IIf(lAliOpt, GenMath.Azimuth2Math(lAzm), 0.0)))
                    Next
                  End If
                End If
                ' The loop ends here even when a point prompt above was cancelled.
                lEndPic = True
              Case "RADIAL"
                Dim lPno As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Center Point:")
                Dim lPnr As PromptPointResult = SupExtEditor.ActEdt.GetPoint(lPno)
                If lPnr.Status = PromptStatus.OK Then
                  Dim lPdo As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Radius Distance:")
                  ' Zero and negative radii are refused, so every label is placed a positive
                  ' distance from the center.
                  lPdo.AllowZero = False
                  lPdo.AllowNegative = False
                  lPdo.UseBasePoint = True
                  lPdo.BasePoint = lPnr.Value
                  Dim lPdr As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(lPdo)
                  If lPdr.Status = PromptStatus.OK Then
                    For Each lSvyPnt As SurveyPoint In lSvyLst
                      ' Each label is placed on the ray from the center toward its own point, at
                      ' the fixed radius. For example, center (0,0), radius 5 and a point at
                      ' (0,20) put the label at (0,5).
                      Dim lAzm As Double = SupExtMath.Azimuth(lPnr.Value, lSvyPnt.Location)
                      Dim lPntLoc As Point3d = SupExtMath.PntPolar(lPnr.Value, lAzm, lPdr.Value, lSvyPnt.Elevation)
                      Call Points.SetLabelParm(lSvyPnt, lPntLoc, CDbl(IIf(lAliOpt, GenMath.Azimuth2Math(lAzm), 0.0)))
                    Next
                  End If
                End If
                lEndPic = True
            End Select
          Else
            lEndPic = True
          End If
        End While
      End If
      '
      lTrans.Commit()
    End Using
  End Sub
  '
  Public Sub LabelNear()
    Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '
    Dim lSvyLst As List(Of SurveyPoint) = Points.SelectPoints("")
    If lSvyLst.Count > 0 Then
      Dim lPko As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Pick Near Starting Point: ")
      Dim lPkr As PromptPointResult = SupExtEditor.ActEdt.GetPoint(lPko)
      If lPkr.Status = PromptStatus.OK Then
        Dim lPktLst As List(Of Autodesk.AutoCAD.Geometry.Point3d) = New List(Of Autodesk.AutoCAD.Geometry.Point3d)
        Dim lCurLoc As Autodesk.AutoCAD.Geometry.Point3d = lPkr.Value
        Dim lEndPic As Boolean = False
        Dim lIdxLst As List(Of Integer) = New List(Of Integer)
        ' The points are ordered greedily. Starting from the pick, each pass takes the nearest
        ' point whose index is not yet in lIdxLst, adds it to the path and moves the current
        ' position to it, until every point has been used.
        While lEndPic = False
          Dim lIdxPik As Integer = -1
          Dim lXclPnt As Autodesk.AutoCAD.Geometry.Point3d
          ' Starting from Double.MaxValue means the first unused point is always accepted. The
          ' strict comparison below keeps the lower index when two points are equally close.
          Dim lShoDst As Double = Double.MaxValue
          For lCnt As Integer = 0 To lSvyLst.Count - 1
            If lIdxLst.Contains(lCnt) = False Then
              Dim lSvyPnt As SurveyPoint = lSvyLst(lCnt)
              Dim lSvyDst As Double = SupExtPoint3d.DistanceTo(lCurLoc, lSvyPnt.Location, False)
              If lSvyDst < lShoDst Then
                lXclPnt = lSvyPnt.Location
                lIdxPik = lCnt
                lShoDst = lSvyDst
              End If
            End If
          Next
          '
          If lIdxPik > -1 Then
            Call lIdxLst.Add(lIdxPik)
            Call lPktLst.Add(lXclPnt)
            lCurLoc = lXclPnt
          Else
            lEndPic = True
          End If
        End While
        ' At least two ordered points are needed for one dimension, so a selection of one point
        ' adds nothing.
        If lPktLst.Count > 1 Then
          Using lTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim lMspBtr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            ' One aligned dimension is added per consecutive pair, so n ordered points give n-1
            ' dimensions along the chain.
            For lCnt As Integer = 0 To lPktLst.Count - 2
              Dim lNxtPos As Integer = lCnt + 1
              Dim lDimAli As AlignedDimension = SupExtBlockRec.AddDimAli(lMspBtr, lPktLst(lCnt), lPktLst(lNxtPos), "")
              ' DIMSE1 and DIMSE2 suppress both extension lines. With DIMTIH and DIMTOH off, the
              ' text follows the dimension line instead of staying horizontal, both inside and
              ' outside the extension lines.
              lDimAli.Dimse1 = True
              lDimAli.Dimse2 = True
              lDimAli.Dimtih = False
              lDimAli.Dimtoh = False
            Next
            lTrans.Commit()
          End Using
        End If
      End If
    End If
  End Sub
  '
  Public Sub List()
    Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '
    Using lTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      Dim lSvyLst As List(Of SurveyPoint) = Points.SelectPoints("")
      If lSvyLst.Count > 0 Then
        ' The number format comes from the LUPREC system variable, so northing, easting and
        ' elevation are echoed with the drawing's linear-units precision.
        Dim lFrmStr As String = CStr(GenFormat.FormatStr(CInt(Core.Application.GetSystemVariable("LUPREC")), True))
        For Each lSvyPnt As SurveyPoint In lSvyLst
          ' One line is echoed per point: number, northing, easting, elevation and full
          ' description, separated by two spaces.
          Call SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("{0}  {1}  {2}  {3}  {4}", lSvyPnt.Point, lSvyPnt.Northing.ToString(lFrmStr), lSvyPnt.Easting.ToString(lFrmStr), lSvyPnt.Elevation.ToString(lFrmStr), lSvyPnt.FullDescription), True)
        Next
      End If
      '
      lTrans.Commit()
    End Using
  End Sub
End Module
