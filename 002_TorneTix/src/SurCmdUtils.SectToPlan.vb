' SectToPlan is an AutoCAD command that turns cross-section drawings into 3D geometry placed in
' plan along a selected horizontal alignment. One keyword prompt picks among four branches. Tag
' places station/elevation MText at section datum points. Breaks places numbered text labels on
' section polyline vertices. Interval sets the station step that Tag uses. Process reads the
' section polylines together with those tags and labels and draws 3D polylines. Tag and Breaks
' must run on the sections before Process. The runs share state through registry values under
' C3DTools/SurCnvSec.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Partial Public Module SurCmdUtils

  '*************************************************
  ' Surface Commands
  '*************************************************
  ';Convert Section to Plan ....

  Public Sub SectToPlan()

    'get current interval
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    ' A stored interval is read at the start of every run, with 100 as the default. Only the Tag
    ' branch uses it, so a value saved by Interval takes effect on the next run.
    Dim lnterval As Double = GenRegistry.RegGetValue("C3DTools", "SurCnvSec", "IntOpt", 100.0)

    'prompt for option ("BREAKS","INTERVAL","PROCESS","TAG")
    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Interval (" + lnterval.ToString("0.00") + ")", True)
    Dim pko As New PromptKeywordOptions(vbCrLf & "DS> Option ")
    pko.Keywords.Add("Breaks")
    pko.Keywords.Add("Interval")
    pko.Keywords.Add("Process")
    pko.Keywords.Add("Tag")
    ' The default keyword is the option chosen last time, falling back to Tag.
    pko.Keywords.Default = GenRegistry.RegGetValue("C3DTools", "SurCnvSec", "KeyOpt", "Tag")
    Dim pkr As PromptResult = SupExtEditor.ActEdt.GetKeywords(pko)
    If pkr.Status = PromptStatus.OK Then
    Else
      Exit Sub
    End If
    ' The choice is saved before the branch runs, so it becomes the next default even if a later
    ' prompt is cancelled.
    GenRegistry.RegPutValue("C3DTools", "SurCnvSec", "KeyOpt", pkr.StringResult)
    Select Case pkr.StringResult.ToUpper
      Case "BREAKS"

        'input break point id
        Dim psto As New PromptStringOptions(vbCrLf & "DS> Break ID String:")
        ' The ID pattern defaults to the last one entered. Each '#' in it is replaced by the
        ' running label number.
        psto.DefaultValue = GenRegistry.RegGetValue("C3DTools", "SurCnvSec", "IdsOpt", "EP#")
        Dim pstr As PromptResult = SupExtEditor.ActEdt.GetString(psto)
        If pstr.Status = PromptStatus.OK Then
        Else
          Exit Sub
        End If
        GenRegistry.RegPutValue("C3DTools", "SurCnvSec", "IdsOpt", pstr.StringResult)

        'input break points
        Dim lOsValue As Integer = Core.Application.GetSystemVariable("OSMODE")
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Osnap set to EndPoint ...", True)
        Core.Application.SetSystemVariable("OSMODE", 1)
        Dim lIndex As Integer = 1
        Do
          Dim psno As New PromptPointOptions(vbCrLf & "DS> Break Point:")
          ' With AllowNone, pressing Enter returns a non-OK status, which ends the loop normally.
          psno.AllowNone = True
          Dim pnto As PromptPointResult = SupExtEditor.ActEdt.GetPoint(psno)
          If pnto.Status = PromptStatus.OK Then
          Else
            Exit Do
          End If
          Dim bpid As String = pstr.StringResult
          ' For example, pattern "EP#" with index 3 gives "EP3".
          bpid = bpid.Replace("#", lIndex.ToString)
          ' Each label is committed in its own transaction, so labels already placed stay if a
          ' later prompt is cancelled.
          Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim acBlkTblRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            Dim lText As New DBText()
            lText.SetDatabaseDefaults()
            lText.TextString = bpid
            ' The label height is a quarter of the drawing's TEXTSIZE.
            lText.Height = SupExtDatabase.ActDbs.Textsize * 0.25
            lText.HorizontalMode = TextHorizontalMode.TextCenter
            lText.VerticalMode = TextVerticalMode.TextVerticalMid
            ' Centered text is positioned by its alignment point, and Process reads this same
            ' point back to find the matching vertex.
            lText.AlignmentPoint = pnto.Value
            acBlkTblRec.AppendEntity(lText)
            acTrans.AddNewlyCreatedDBObject(lText, True)
            acTrans.Commit()
          End Using
          lIndex += 1
        Loop
        Core.Application.SetSystemVariable("OSMODE", lOsValue)
      Case "INTERVAL"

        'input interval
        Dim pdbo As New PromptDoubleOptions(vbCrLf & "DS> Interval Value:")
        pdbo.DefaultValue = lnterval
        Dim pdbr As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pdbo)
        If pdbr.Status = PromptStatus.OK Then
        Else
          Exit Sub
        End If
        lnterval = pdbr.Value
        GenRegistry.RegPutValue("C3DTools", "SurCnvSec", "IntOpt", pdbr.Value)
      Case "PROCESS"

        'select alignment & break lines
        Dim lAlgInfo As Alignments.AlignInfo = Alignments.SelectAlignment
        ' An invalid horizontal alignment id means none was chosen, so the command ends.
        If lAlgInfo.HorOid.IsValid Then
        Else
          Exit Sub
        End If

        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Section Polylines, Break & Tag Annotation  ...")
        Dim ltypes As New List(Of TypedValue)
        ' LWPOLYLINE entities are the sections, MTEXT entities are the station/elevation tags, and
        ' TEXT entities are the break labels.
        ltypes.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE,MTEXT,TEXT"))
        Dim lfilter As New SelectionFilter(ltypes.ToArray)
        Dim pselr As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(lfilter)
        If pselr.Status = PromptStatus.OK Then
        Else
          Exit Sub
        End If

        'input exaggeration
        Dim pdbo As New PromptDoubleOptions(vbCrLf & "DS> Exaggeration:")
        ' Vertical offsets in the sections are divided by this value. The default of 1 leaves them
        ' unscaled.
        pdbo.DefaultValue = 1
        Dim pdbr As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pdbo)
        If pdbr.Status = PromptStatus.OK Then
        Else
          Exit Sub
        End If
        Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
          Dim acBlkTblRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
          ' These five collections hold the polylines, the layer of the first label seen for each
          ' ID, each label position mapped to its ID, each tag location mapped to (station,
          ' elevation), and the break points for each ID keyed by station.
          Dim lOids As New List(Of ObjectId)
          Dim lLayers As New Dictionary(Of String, ObjectId)
          Dim lTags As New Dictionary(Of Point2d, String)
          Dim lDatum As New Dictionary(Of Point3d, Point2d)
          Dim lGroups As New Dictionary(Of String, SortedDictionary(Of Double, Point3d))

          'separate tag mtext from section polylines
          For Each lOid As ObjectId In pselr.Value.GetObjectIds
            Dim ltent As Entity = lOid.GetObject(OpenMode.ForRead)
            If TypeOf (ltent) Is DBText Then
              Dim ltext As DBText = ltent
              ' Labels are keyed by their exact 2D position, so two labels at the same point make
              ' Add throw.
              lTags.Add(SupExtPoint3d.To2D(ltext.AlignmentPoint), ltext.TextString)

              ' The first label found for an ID creates its group and sets the layer of its break
              ' line.
              If lGroups.ContainsKey(ltext.TextString) = False Then
                lLayers.Add(ltext.TextString, ltext.LayerId)
                Dim lGroup As New SortedDictionary(Of Double, Point3d)
                lGroups.Add(ltext.TextString, lGroup)
              End If
            ElseIf TypeOf (ltent) Is MText Then
              Dim lText As MText = ltent
              ' The plain text of a tag written by the Tag branch holds the station on its first
              ' line and the elevation on its second.
              Dim loclist As New List(Of String)(lText.Text.Split(vbCr))
              Dim lstat As Double = GenStrings.ToDouble(loclist(0))
              Dim lelev As Double = GenStrings.ToDouble(loclist(1))
              Dim ldtum As New Point3d(lText.Location.X, lText.Location.Y, lelev)
              ' Tags are keyed by their full 3D location, so two tags at the same location make
              ' Add throw.
              lDatum.Add(lText.Location, New Point2d(lstat, lelev))
            Else
              ' After the selection filter, anything that is neither text nor MText is a section
              ' polyline.
              lOids.Add(lOid)
            End If
          Next

          'convert tag point on section to plan location
          If lDatum.Count > 0 Then
            For Each lOid As ObjectId In lOids
              Dim lpoly As Polyline = lOid.GetObject(OpenMode.ForRead)
              Dim acExt As Extents3d = lpoly.GeometricExtents
              ' Each polyline takes the tag nearest the center of its extents. For example, a
              ' section whose center lies 5 units from tag A and 40 units from tag B uses A's
              ' station and elevation.
              Dim acPnt As Point3d = SupExtExtents3d.Center(acExt)
              Dim lCenters As New List(Of Point2d)
              Dim lBstat As Double = 0
              Dim lBelev As Double = 0
              Dim lBdtum As New Point3d
              Dim lDistm As Double = Double.MaxValue
              For Each lKvp As KeyValuePair(Of Point3d, Point2d) In lDatum
                Dim pdist As Double = SupExtMath.Distance(acPnt, lKvp.Key, False)
                If pdist < lDistm Then
                  lBstat = lKvp.Value.X
                  lBelev = lKvp.Value.Y
                  lBdtum = lKvp.Key
                  lDistm = pdist
                End If
              Next
              Dim lPnt3ds As New List(Of Point3d)
              For lD As Integer = 0 To lpoly.NumberOfVertices - 1
                Dim pntd As Point2d = lpoly.GetPoint2dAt(lD)
                ' The offset is measured horizontally from the datum, and the elevation is scaled
                ' by the exaggeration. For example, a datum at (500,200) tagged elevation 50 and a
                ' vertex at (512,230) with exaggeration 10 give offset 12 and elevation 50 + 30 /
                ' 10 = 53.
                Dim nstat As Double = pntd.X - lBdtum.X
                Dim delev As Double = (pntd.Y - lBdtum.Y) / pdbr.Value
                Dim nelev As Double = lBelev + delev
                Dim prst As Double
                Dim pson As Double
                ' The alignment station and horizontal offset are resolved into two outputs, used
                ' as Y and X of the plan point. Vertices for which the call returns False are left
                ' out of the 3D polyline.
                If Alignments.PointLocation(lAlgInfo.HorOid, lBstat, nstat, prst, pson) Then
                  lPnt3ds.Add(New Point3d(pson, prst, nelev))
                  ' A vertex gains a break point only when a label sits at exactly this 2D
                  ' position.
                  If lTags.ContainsKey(pntd) Then
                    Dim ltgid As String = lTags(pntd)
                    Dim lGroup As SortedDictionary(Of Double, Point3d) = lGroups(ltgid)
                    ' Each ID keeps one point per station. A second hit at the same station is
                    ' ignored.
                    If lGroup.ContainsKey(lBstat) = False Then
                      lGroup.Add(lBstat, New Point3d(pson, prst, nelev))
                    End If
                    lGroups(ltgid) = lGroup
                  End If
                End If
              Next
              ' The new 3D polyline takes the source polyline's properties, such as layer and
              ' color.
              Using lPoly3d As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(lPnt3ds), False)
                lPoly3d.SetDatabaseDefaults()
                lPoly3d.SetPropertiesFrom(lpoly)
                acBlkTblRec.AppendEntity(lPoly3d)
                acTrans.AddNewlyCreatedDBObject(lPoly3d, True)
              End Using
            Next
            ' One open 3D break line is drawn per label ID. The SortedDictionary orders its
            ' vertices by ascending station, e.g. EP1 found at stations 200, 0 and 100 is joined
            ' as 0, 100, 200.
            For Each lKvp As KeyValuePair(Of String, SortedDictionary(Of Double, Point3d)) In lGroups
              Dim lpnt3ds As New List(Of Point3d)
              Dim lGroup As SortedDictionary(Of Double, Point3d) = lKvp.Value
              For Each lKvpi As KeyValuePair(Of Double, Point3d) In lGroup
                lpnt3ds.Add(lKvpi.Value)
              Next
              Using lPoly3d As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(lpnt3ds), False)
                lPoly3d.SetDatabaseDefaults()
                lPoly3d.LayerId = lLayers(lKvp.Key)
                acBlkTblRec.AppendEntity(lPoly3d)
                acTrans.AddNewlyCreatedDBObject(lPoly3d, True)
              End Using
            Next
          Else
            ' Without tags no vertex can be placed, so nothing is drawn.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error: No Tag Mtext Objects Selected !!!", True)
          End If
          acTrans.Commit()
        End Using
      Case "TAG"
        ' Both defaults start at 0 for the first tag.
        Dim lStat As Double
        Dim lElev As Double

        'input tag points
        Do

          'input tag point
          Dim psno As New PromptPointOptions(vbCrLf & "DS> Mark Point:")
          Dim pnto As PromptPointResult = SupExtEditor.ActEdt.GetPoint(psno)
          If pnto.Status = PromptStatus.OK Then
          Else
            Exit Do
          End If

          'input station
          Dim psdo As New PromptDoubleOptions(vbCrLf & "DS> Station Value:")
          ' The first station defaults to 0. Each later station defaults to the previous station
          ' plus the interval, so an interval of 100 gives 0, 100, 200. The elevation defaults to
          ' the last value entered.
          psdo.DefaultValue = lStat
          ' UseDefaultValue lets Enter accept the suggested value.
          psdo.UseDefaultValue = True
          Dim psdr As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(psdo)
          If psdr.Status = PromptStatus.OK Then
          Else
            Exit Do
          End If

          'input elevation
          Dim pedo As New PromptDoubleOptions(vbCrLf & "DS> Elevation Value:")
          pedo.DefaultValue = lElev
          pedo.UseDefaultValue = True
          Dim pedr As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pedo)
          If pedr.Status = PromptStatus.OK Then
          Else
            Exit Do
          End If

          'draw tag Station/Elevation annotation
          Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim acBlkTblRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            Dim lText As New MText()
            lText.SetDatabaseDefaults()
            ' "\P" is the MText paragraph break, which puts the station and elevation on separate
            ' lines in the order Process reads them.
            lText.Contents = psdr.Value.ToString & "\P" & pedr.Value.ToString
            lText.Attachment = AttachmentPoint.MiddleCenter
            lText.Location = pnto.Value
            ' A width of 0 means the text does not wrap.
            lText.Width = 0
            acBlkTblRec.AppendEntity(lText)
            acTrans.AddNewlyCreatedDBObject(lText, True)
            acTrans.Commit()
          End Using

          'update station & elevation
          lElev = pedr.Value
          ' The next suggested station is this one plus the interval.
          lStat = psdr.Value + lnterval
        Loop
    End Select
  End Sub

End Module
