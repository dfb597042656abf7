' Turns selected drawing text into survey points, in one of two ways. Each text can become a point
' at its own insertion location, or points can come from other selected geometry: node objects,
' crossings of short lines, or centers of small objects. In the second case the nearest text
' within a search radius supplies the point number, elevation or description. GeoSel_Click fills
' TxtCol, and Accept_Click consumes it in a single transaction that posts the points and then
' either erases the sources or draws red lines from each point to the text it matched.
' MainForm_Load restores the option and distance settings under ObjKey, and MainForm_FormClosing
' saves them again.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class PntConvText
  Inherits Form

  ''' <summary>
  ''' Serves both as the subkey for the persisted settings and as the help topic passed to ShowHelp.
  ''' </summary>
  Private ObjKey As String = "PntCnvTxt"
  ''' <summary>
  ''' Replaced on every successful selection in GeoSel_Click, which enables Accept only when the
  ''' list is non-empty; Accept_Click reads it without changing it.
  ''' </summary>
  Private TxtCol As New List(Of ObjectId)

  ''' <summary>
  ''' Holds a pair of points: the ends of a short line in the intersection search, or a point and
  ''' its matched text location for the lines drawn afterwards.
  ''' </summary>
  Private Structure CheckVector
    Public BegPnt As Point3d
    Public EndPnt As Point3d
  End Structure

  ''' <summary>
  ''' Records, for one text, its bound point nearest the current location and the text string; these
  ''' are kept sorted by distance in the two-text elevation mode.
  ''' </summary>
  Private Structure DoubleData
    Public FndPnt As Point3d
    Public FndStr As String
  End Structure

  ''' <summary>
  ''' Distances are measured to the points returned by Boundary, not to the text's insertion point.
  ''' </summary>
  Private Structure TextBounds
    Public TxtStr As String
    Public BndPts As List(Of Point3d)
  End Structure

  ''' <summary>
  ''' RetIds gathers the processed objects for optional erasure, VecCol the point-to-text links, and
  ''' SptCol the points to post; everything happens inside one transaction that is committed only at
  ''' the end.
  ''' </summary>
  Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
    Dim RetIds As New List(Of ObjectId)
    Dim VecCol As New List(Of CheckVector)
    Dim SptCol As New List(Of SurveyPoint)
    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
      Dim MSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

      ' Each text becomes a point at its own location. With the two-text elevation,
      ' number-and-elevation or no-text options, only the location is set.
      If OthNon.Checked Then
        For Each LnId As ObjectId In TxtCol
          Dim TxtStr As String = ""
          Dim SurPnt As New SurveyPoint
          Dim DbnTxt As Entity = LnId.GetObject(OpenMode.ForRead)
          If TypeOf DbnTxt Is MText Then
            Dim DbnMtx As MText = DbnTxt
            SurPnt.Location = DbnMtx.Location
            TxtStr = DbnMtx.Text
          ElseIf TypeOf DbnTxt Is DBText Then
            Dim DbnTxtT As DBText = DbnTxt
            SurPnt.Location = DbnTxtT.Position
            TxtStr = DbnTxtT.TextString
          End If
          If TxtNum.Checked Then
            SurPnt.Point = TxtStr
          ElseIf TxtEl1.Checked Then
            SurPnt.Location.SetElevAbsolute(TxtStr.StripNonNumber(True).ToDouble)
          ElseIf TxtDes.Checked Then
            SurPnt.RawDescription = TxtStr
          End If
          SptCol.Add(SurPnt)
          RetIds.Add(LnId)
        Next
      Else
        ' Text objects are reduced to a string plus boundary points, and every other object goes
        ' to OthIds as a geometry source.
        Dim OthIds As New List(Of ObjectId)
        Dim BndCol As New List(Of TextBounds)
        For Each TxtId As ObjectId In TxtCol
          Dim OthPts As List(Of Point3d) = Nothing
          Dim DbnTxt As Entity = Trans.GetObject(TxtId, OpenMode.ForRead)
          Dim Bounds As New TextBounds
          If TypeOf DbnTxt Is MText Then
            Dim DbnMtx As MText = DbnTxt
            Dim TxtStr As String = DbnMtx.Text
            ' Turning MText line breaks into "|" lets the number-and-elevation option take the
            ' first line as the number and the last line as the elevation.
            TxtStr = TxtStr.Replace(vbCrLf, "|")
            Bounds.BndPts = Boundary(DbnMtx)
            Bounds.TxtStr = TxtStr
            BndCol.Add(Bounds)
          ElseIf TypeOf DbnTxt Is DBText Then
            Dim DbnTxtT As DBText = DbnTxt
            Bounds.BndPts = Boundary(DbnTxtT)
            Bounds.TxtStr = DbnTxtT.TextString
            BndCol.Add(Bounds)
          Else
            OthIds.Add(TxtId)
          End If
          ' Every selected id is queued for erasure, geometry as well as text.
          RetIds.Add(TxtId)
        Next
        ' Collects the candidate point locations that the selected geometry yields.
        Dim DirPts As New List(Of Point3d)
        If OthNod.Checked Then
          For Each OthId As ObjectId In OthIds
            Dim DbnOth As Entity = Trans.GetObject(OthId, OpenMode.ForRead)
            If TypeOf DbnOth Is Circle Then
              DirPts.Add(CType(DbnOth, Circle).Center)
            ElseIf TypeOf DbnOth Is Ellipse Then
              DirPts.Add(CType(DbnOth, Ellipse).Center)
            ElseIf TypeOf DbnOth Is BlockReference Then
              DirPts.Add(CType(DbnOth, BlockReference).Position)
            ElseIf TypeOf DbnOth Is DBPoint Then
              DirPts.Add(CType(DbnOth, DBPoint).Position)
            End If
            RetIds.Add(OthId)
          Next
        ElseIf OthLin.Checked Then
          ' Only lines whose 2D length is at most LinLen qualify. Longer lines still join RetIds
          ' but are never intersected.
          Dim TheDis As Double = LinLen.Text
          Dim LinFnd As New Dictionary(Of ObjectId, CheckVector)
          For Each LinId As ObjectId In OthIds
            Dim DbnLin As Line = Trans.GetObject(LinId, OpenMode.ForRead)
            If DbnLin.Length2d <= TheDis Then
              Dim TheVec As New CheckVector
              TheVec.BegPnt = DbnLin.StartPoint
              TheVec.EndPnt = DbnLin.EndPoint
              LinFnd.Add(LinId, TheVec)
            End If
            RetIds.Add(LinId)
          Next
          ' Every ordered pair of distinct short lines is tested, and only a PntIntDirDir result
          ' of 1 counts as a crossing. The exact-equality Contains check stops an identical point
          ' from being added twice.
          For Each LinId As ObjectId In OthIds
            If LinFnd.ContainsKey(LinId) Then
              Dim LinVec As CheckVector = LinFnd(LinId)
              For Each CmpId As ObjectId In OthIds
                If Not LinId.Equals(CmpId) Then
                  Dim TheInt As New Point3d
                  If LinFnd.ContainsKey(CmpId) Then
                    Dim CmpVec As CheckVector = LinFnd(CmpId)
                    If PntIntDirDir(LinVec.BegPnt, LinVec.EndPnt, CmpVec.BegPnt, CmpVec.EndPnt, TheInt) = 1 Then
                      ' The crossing takes the lines' shared Z only when both lines are flat and
                      ' at the same elevation; otherwise it keeps the Z that PntIntDirDir
                      ' returned.
                      If LinVec.BegPnt.Z.Equals(LinVec.EndPnt.Z) Then
                        If CmpVec.BegPnt.Z.Equals(CmpVec.EndPnt.Z) Then
                          If LinVec.BegPnt.Z.Equals(CmpVec.BegPnt.Z) Then
                            TheInt = New Point3d(TheInt.X, TheInt.Y, LinVec.BegPnt.Z)
                          End If
                        End If
                      End If
                      If Not DirPts.Contains(TheInt) Then
                        DirPts.Add(TheInt)
                      End If
                    End If
                  End If
                End If
              Next
            End If
          Next
        ElseIf OthCen.Checked Then
          ' An object counts only when its extents fit within LinLen in both directions. With
          ' LinLen 5, extents of 3 by 4 give their center, while extents of 6 by 1 are skipped.
          Dim TheDis As Double = LinLen.Text
          For Each GeoId As ObjectId In OthIds
            Dim DbnGeo As Entity = GeoId.GetObject(OpenMode.ForRead)
            Dim GeoEx As Extents3d = DbnGeo.GeometricExtents
            If GeoEx.Width <= TheDis AndAlso GeoEx.Height <= TheDis Then
              DirPts.Add(GeoEx.Center)
            End If
          Next
        End If
        ' When a debugger is attached, the text boundaries are drawn as closed polylines in color
        ' 5 and committed along with the rest.
        If System.Diagnostics.Debugger.IsAttached Then
          For Each TxtBnd As TextBounds In BndCol
            Dim TxtBnd1 As Polyline = TxtBnd.BndPts.ToPolyline
            TxtBnd1.ColorIndex = 5
            TxtBnd1.Closed = True
            MSpc.AppendEntity(TxtBnd1)
            Trans.AddNewlyCreatedDBObject(TxtBnd1, True)
          Next
        End If
        If DirPts.Count > 0 Then
          ' MaxDis is the search radius for matching text to each candidate point.
          Dim MxsDis As Double = MaxDis.Text.ToDouble
          ProgressInit(ActEdt, "Evaluating: ", DirPts.Count)
          For Each PlnPnt As Point3d In DirPts
            ' A point keeps "<Auto>" as its number unless a text supplies one.
            Dim FndNum As String = "<Auto>"
            Dim RawDesc As String = ""
            Dim FndEle As String = ""
            Dim SpnCol As New List(Of Point3d)
            ' With TxtNon, no text is matched, and the point gets only its location and the
            ' default number.
            If Not TxtNon.Checked Then
              Dim FndStr As String = ""
              Dim DfsDis As Double = Double.MaxValue
              ' Finds the single nearest bound point within the radius across all texts. Because
              ' the test is <=, a later text wins a tie.
              If Not TxtEl2.Checked Then
                Dim FndPnt As New Point3d
                For Each TxtBnd As TextBounds In BndCol
                  For Each BndPnt As Point3d In TxtBnd.BndPts
                    Dim TxtDis As Double = Distance(PlnPnt, BndPnt, False)
                    If TxtDis <= MxsDis Then
                      If TxtDis <= DfsDis Then
                        FndStr = TxtBnd.TxtStr
                        FndPnt = BndPnt
                        DfsDis = TxtDis
                      End If
                    End If
                  Next
                Next
                If FndStr.Length > 0 Then
                  SpnCol.Add(FndPnt)
                End If
              Else
                ' Two-text elevation: each text contributes its own nearest in-range bound point,
                ' keyed by distance so the two closest texts come first.
                Dim FndDat As New SortedDictionary(Of Double, DoubleData)
                For Each TxtBnd As TextBounds In BndCol
                  Dim FndPnt As New Point3d
                  For Each BndPnt As Point3d In TxtBnd.BndPts
                    Dim TxtDis As Double = Distance(PlnPnt, BndPnt, False)
                    If TxtDis <= MxsDis Then
                      If TxtDis <= DfsDis Then
                        FndPnt = BndPnt
                        DfsDis = TxtDis
                      End If
                    End If
                  Next
                  If FndPnt.IsValid Then
                    Dim TxtDat As New DoubleData
                    TxtDat.FndPnt = FndPnt
                    TxtDat.FndStr = TxtBnd.TxtStr
                    If Not FndDat.ContainsKey(DfsDis) Then
                      FndDat.Add(DfsDis, TxtDat)
                    Else
                      ' A tied distance is raised by 1e-8 until the key is free, so equally
                      ' distant texts are kept rather than rejected by Add.
                      DfsDis += 0.00000001
                      Do While FndDat.ContainsKey(DfsDis)
                        DfsDis += 0.00000001
                      Loop
                      FndDat.Add(DfsDis, TxtDat)
                    End If
                  End If
                  ' Reset so that each text's nearest distance is measured independently.
                  DfsDis = Double.MaxValue
                Next
                ' With fewer than two texts in range, no elevation string is built.
                If Not FndDat.Count < 2 Then
                  Dim FndKey As New List(Of Double)(FndDat.Keys)
                  Dim FisDat As DoubleData = FndDat(FndKey(0))
                  Dim SecDat As DoubleData = FndDat(FndKey(1))
                  ' The text nearer to the point is placed before the dot when it lies left of the
                  ' point. For example, "102" to the left and "45" as the second text give
                  ' "102.45".
                  If FisDat.FndPnt.X < PlnPnt.X Then
                    FndStr = FisDat.FndStr & "." & SecDat.FndStr
                  Else
                    FndStr = SecDat.FndStr & "." & FisDat.FndStr
                  End If
                  SpnCol.Add(FisDat.FndPnt)
                  SpnCol.Add(SecDat.FndPnt)
                End If
              End If
              ' The chosen option decides which field receives the matched string.
              If FndStr.Length > 0 Then
                If TxtNum.Checked Then
                  FndNum = FndStr
                ElseIf TxtEl1.Checked Or TxtEl2.Checked Then
                  FndEle = FndStr
                ElseIf TxtDes.Checked Then
                  RawDesc = FndStr
                ElseIf TxtNoe.Checked Then
                  FndNum = SplitFirst(FndStr, "|")
                  FndEle = SplitLast(FndStr, "|")
                End If
                ' A spaced elevation without a dot has its spaces turned into dots after
                ' StripDouble; with a dot present, spaces are simply removed, so "102. 45" becomes
                ' "102.45".
                If FndEle.Contains(" ") Then
                  If Not FndEle.Contains(".") Then
                    FndEle = FndEle.StripDouble
                    FndEle = FndEle.Replace(" ", ".")
                  Else
                    FndEle = FndEle.Replace(" ", "")
                  End If
                End If
                ' A non-numeric elevation is ignored, and the point keeps the Z its source
                ' geometry gave it.
                If IsNumeric(FndEle) Then
                  PlnPnt.SetElevAbsolute(FndEle)
                End If
              End If
            End If
            Dim TxtVar As New SurveyPoint
            TxtVar.Point = FndNum
            TxtVar.Location = PlnPnt
            TxtVar.RawDescription = RawDesc
            SptCol.Add(TxtVar)
            ' One link is recorded per matched bound point: one link for a single text, two for
            ' the two-text elevation.
            For Each ChkPnt As Point3d In SpnCol
              Dim NewVec As New CheckVector
              NewVec.BegPnt = PlnPnt
              NewVec.EndPnt = ChkPnt
              VecCol.Add(NewVec)
            Next
            ProgressBump(ActEdt)
          Next
          ProgressStop(ActEdt)
        End If
      End If
      ' DoEvents lets the command-line message appear before the long posting call runs.
      EchoString(ActEdt, "DS> Posting (" & SptCol.Count & ") Points to Drawing ... ", False)
      DoEvents()
      Points.Add(SptCol, False, "")
      EchoString(ActEdt, "DS> Posting (" & SptCol.Count & ") Points to Drawing ... Done.", True)
      DoEvents()

      ' TxtDel erases every id in RetIds within this transaction. TxtBet instead draws red lines
      ' (color 1) from each point to its matched text. Any other choice leaves the sources in
      ' place.
      If TxtDel.Checked Then
        ObjectErase(ActDbs, RetIds)
      ElseIf TxtBet.Checked Then
        For Each FndVar As CheckVector In VecCol
          ' Disposing the wrapper after AddNewlyCreatedDBObject leaves the line in the database
          ' once the transaction commits.
          Using NewBrk As New Line
            NewBrk.SetDatabaseDefaults()
            NewBrk.ColorIndex = 1
            NewBrk.StartPoint = FndVar.BegPnt
            NewBrk.EndPoint = FndVar.EndPnt
            MSpc.AppendEntity(NewBrk)
            Trans.AddNewlyCreatedDBObject(NewBrk, True)
          End Using
        Next
      End If
      ' Timing covers only the commit, which is reported in seconds to three decimals.
      Dim NowDat As DateTime = Now
      EchoString(ActEdt, "DS> Committing Transaction ... ", False)
      DoEvents()
      Trans.Commit()
      EchoString(ActEdt, "DS> Committing Transaction ... " &
                   Now.Subtract(NowDat).TotalSeconds.ToString("0.000 Seconds"), True)
      DoEvents()
    End Using
    ' Closing the form triggers MainForm_FormClosing, which saves the current settings.
    Me.Close()
  End Sub

  Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Hides the form so the user can pick two points in the drawing, and stores the 2D distance in
  ''' MaxDis rounded to two decimals. A cancelled prompt leaves MaxDis unchanged.
  ''' </summary>
  Private Sub DisPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DisPik.Click
    FormHide(ActEdt, Me, False)
    Dim DbtOpt As New PromptDistanceOptions(vbCrLf & "DS> Distance:")
    DbtOpt.Only2d = True
    Dim DbtRes As PromptDoubleResult = ActEdt.GetDistance(DbtOpt)
    If DbtRes.Status = PromptStatus.OK Then
      MaxDis.Text = Format(DbtRes.Value, "0.00")
    End If
    FormShow(ActEdt, Me, False)
  End Sub

  ''' <summary>
  ''' The filter is a comma-separated list of DXF type names. Text types are always included, and
  ''' the current geometry option adds its own entity types.
  ''' </summary>
  Private Sub GeoSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GeoSel.Click
    FormHide(ActEdt, Me, False)
    Dim TpeStr As String = "TEXT,MTEXT"
    If OthNod.Checked Then
      TpeStr &= ",CIRCLE,ELLIPSE,INSERT,POINT"
    ElseIf OthLin.Checked Then
      TpeStr &= ",LINE"
    ElseIf OthCen.Checked Then
      TpeStr &= ",LWPOLYLINE,POLYLINE,MLINE"
    End If
    Dim DxfCol As New List(Of TypedValue)
    DxfCol.Add(New TypedValue(DxfCode.Start, TpeStr))
    EchoString(ActEdt, "DS> Select " & TpeStr & " to process...", True)
    Dim SelFlt As New SelectionFilter(DxfCol.ToArray)
    Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFlt)
    If SelRes.Status = PromptStatus.OK Then
      ' A new selection replaces any earlier one rather than adding to it.
      TxtCol = New List(Of ObjectId)(SelRes.Value.GetObjectIds)
      Accept.Enabled = TxtCol.Count > 0
    End If
    FormShow(ActEdt, Me, False)
  End Sub

  ''' <summary>
  ''' Works like DisPik_Click but sets the LinLen limit used in the line-length and extents tests.
  ''' </summary>
  Private Sub LenPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LenPik.Click
    FormHide(ActEdt, Me, False)
    Dim DbtOpt As New PromptDistanceOptions(vbCrLf & "DS> Distance:")
    DbtOpt.Only2d = True
    Dim DbtRes As PromptDoubleResult = ActEdt.GetDistance(DbtOpt)
    If DbtRes.Status = PromptStatus.OK Then
      LinLen.Text = Format(DbtRes.Value, "0.00")
    End If
    FormShow(ActEdt, Me, False)
  End Sub

  ''' <summary>
  ''' The distances are saved as their text, and the options as their checked states.
  ''' </summary>
  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    RegPutValue("C3DTools", ObjKey, "TxtDis", MaxDis.Text)
    RegPutValue("C3DTools", ObjKey, "TxtLen", LinLen.Text)
    RegPutValue("C3DTools", ObjKey, "TxtNum", TxtNum.Checked)
    RegPutValue("C3DTools", ObjKey, "TxtEl1", TxtEl1.Checked)
    RegPutValue("C3DTools", ObjKey, "TxtEl2", TxtEl2.Checked)
    RegPutValue("C3DTools", ObjKey, "TxtNoe", TxtNoe.Checked)
    RegPutValue("C3DTools", ObjKey, "TxtNon", TxtNon.Checked)
    RegPutValue("C3DTools", ObjKey, "TxtDes", TxtDes.Checked)
    RegPutValue("C3DTools", ObjKey, "OthNon", OthNon.Checked)
    RegPutValue("C3DTools", ObjKey, "OthNod", OthNod.Checked)
    RegPutValue("C3DTools", ObjKey, "OthLin", OthLin.Checked)
    RegPutValue("C3DTools", ObjKey, "OthCen", OthCen.Checked)
    RegPutValue("C3DTools", ObjKey, "TxtBet", TxtBet.Checked)
    RegPutValue("C3DTools", ObjKey, "TxtDel", TxtDel.Checked)
    RegPutValue("C3DTools", ObjKey, "TxtNot", TxtNot.Checked)
  End Sub

  ''' <summary>
  ''' Defaults when nothing is saved: radius 10.0, length 5.0, elevation from a single text,
  ''' short-line crossings, and erasing the sources.
  ''' </summary>
  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    If ActEdt.DarkTheme Then SetDark(Me, AppUseBlu)
    If Not Debugger.IsAttached Then
      Me.Text = "C3DTools " & Me.Text
    End If
    MaxDis.Text = RegGetValue("C3DTools", ObjKey, "TxtDis", "10.0")
    LinLen.Text = RegGetValue("C3DTools", ObjKey, "TxtLen", "5.0")
    TxtNum.Checked = RegGetValue("C3DTools", ObjKey, "TxtNum", False)
    TxtEl1.Checked = RegGetValue("C3DTools", ObjKey, "TxtEl1", True)
    TxtEl2.Checked = RegGetValue("C3DTools", ObjKey, "TxtEl2", False)
    TxtNoe.Checked = RegGetValue("C3DTools", ObjKey, "TxtNoe", False)
    TxtNon.Checked = RegGetValue("C3DTools", ObjKey, "TxtNon", False)
    TxtDes.Checked = RegGetValue("C3DTools", ObjKey, "TxtDes", False)
    OthNon.Checked = RegGetValue("C3DTools", ObjKey, "OthNon", False)
    OthNod.Checked = RegGetValue("C3DTools", ObjKey, "OthNod", False)
    OthLin.Checked = RegGetValue("C3DTools", ObjKey, "OthLin", True)
    OthCen.Checked = RegGetValue("C3DTools", ObjKey, "OthCen", False)
    TxtBet.Checked = RegGetValue("C3DTools", ObjKey, "TxtBet", False)
    TxtDel.Checked = RegGetValue("C3DTools", ObjKey, "TxtDel", True)
    TxtNot.Checked = RegGetValue("C3DTools", ObjKey, "TxtNot", False)
  End Sub

  Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
    ActEdt.ShowHelp(ObjKey)
  End Sub

  ''' <summary>
  ''' No point-to-text links exist when each text is its own point, so the red-line option is
  ''' disabled there. LinLen and LenPik are enabled only for the modes that read LinLen.
  ''' </summary>
  Private Sub OptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
      Handles OthNon.CheckedChanged, OthNod.CheckedChanged, OthLin.CheckedChanged
    If OthNon.Checked Then
      TxtNot.Checked = True
      TxtBet.Enabled = False
    Else
      TxtBet.Enabled = True
    End If
    If OthLin.Checked OrElse OthCen.Checked Then
      LinLen.Enabled = True
      LenPik.Enabled = True
    Else
      LinLen.Enabled = False
      LenPik.Enabled = False
    End If
  End Sub
End Class
