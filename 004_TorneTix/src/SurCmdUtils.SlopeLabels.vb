' Places and manages Civil 3D surface slope labels on a surface the user picks, with one keyword
' prompt choosing among several ways to work. The labels can be created at points taken from
' selected entities or from an ASCII or data-table file. They can also be created at offsets along
' an alignment or curve, or at the steepest or flattest surface faces. Existing labels can be
' converted from drafting objects, exported, listed, reported or restyled by slope range. Each
' branch works inside one transaction opened on the picked surface and committed at the end.
' Registry values under "C3DTools" carry defaults from one run to the next, and a single error
' text is echoed after the transaction closes.
Imports System.Text
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Cogo = Autodesk.Civil.DatabaseServices
Imports C3D = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports DotNetSupp


Partial Public Module SurCmdUtils
    ''' <summary>
    ''' Entry point for the command; everything happens in this one method, one keyword branch per
    ''' run.
    ''' </summary>
    Public Sub SlopeLabels()
        SetCommandHelp(ActEdt, "")
'
        Dim PEO As New PromptEntityOptions(vbLf & "DS> Select Surface: ")
        ' Only TIN and grid surfaces can be picked; the True flag makes the filter exact-class, so
        ' other surface kinds are rejected with this message.
        PEO.SetRejectMessage(vbLf & "DS> Selection Error !")
        PEO.AddAllowedClass(GetType(TinSurface), True)
        PEO.AddAllowedClass(GetType(GridSurface), True)
        Dim PER As PromptEntityResult = ActEdt.GetEntity(PEO)
        If PER.Status <> PromptStatus.OK Then Exit Sub
'
        Dim ErrMsg As String = ""
        ' One-element selection filter array, filled with a DXF code 0 (entity type) value by the
        ' branches that filter a selection; later branches ReDim it before reuse.
        Dim TVs(0) As TypedValue
        Dim SfcID As ObjectId = PER.ObjectId
        ' Labels are created with SfcID and the surface is read through Sfc, so every branch below
        ' depends on this first pick.
        Dim Dbs As Database = C3D.DocumentManager.MdiActiveDocument.Database
        ' Any Exit Sub after this point disposes the transaction uncommitted, which aborts it;
        ' each prompt that can exit does so before any label is created or changed.
        Using Trn As Transaction = Dbs.TransactionManager.StartTransaction
            Dim Sfc As Cogo.Surface = Trn.GetObject(SfcID, OpenMode.ForRead)
'
            Dim PKO As New PromptKeywordOptions(vbLf & "DS> Option:")
            PKO.Keywords.Add("Add")
            PKO.Keywords.Add("Convert")
            PKO.Keywords.Add("Export")
            PKO.Keywords.Add("High")
            PKO.Keywords.Add("Import")
            PKO.Keywords.Add("List")
            ' The capital W makes W the shortcut for this keyword; ToUpper below turns it into
            ' "LOW", which the HIGH/LOW case matches.
            PKO.Keywords.Add("loW")
            PKO.Keywords.Add("Offset")
            PKO.Keywords.Add("Report")
            PKO.Keywords.Add("Styles")
            ' The option used last time becomes the default, so pressing Enter repeats the
            ' previous mode.
            PKO.Keywords.Default = GenRegistry.RegGetValue("C3DTools", "SurSlpLab", "PriOpt", "Add")
            Dim PKR As PromptResult = ActEdt.GetKeywords(PKO)
            If PKR.Status <> PromptStatus.OK Then Exit Sub
            ' Saved only after a successful pick, so a cancelled prompt keeps the earlier default.
            GenRegistry.RegPutValue("C3DTools", "SurSlpLab", "PriOpt", PKR.StringResult)
            Select Case PKR.StringResult.ToUpper
'
                Case "ADD"
                    ' Unfiltered selection: any entity type is passed to SupExtEntity.Points,
                    ' which decides what points it yields.
                    Dim PSR As PromptSelectionResult = ActEdt.GetSelection
                    If PSR.Status <> PromptStatus.OK Then Exit Sub
'
                    Dim PDO As New PromptDistanceOptions(vbCrLf & "DS> Increment Distance (0.0 for Vertices)")
                    PDO.AllowZero = True
                    PDO.AllowNegative = False
                    PDO.AllowNone = True
                    ' This spacing is stored under the SurElvLab key rather than SurSlpLab like
                    ' the other options here, so it shares its remembered value with whatever else
                    ' reads that key.
                    PDO.DefaultValue = GenRegistry.RegGetValue("C3DTools", "SurElvLab", "AddInc", 0#)
                    Dim PDR As PromptDoubleResult = ActEdt.GetDistance(PDO)
                    If PDR.Status <> PromptStatus.OK Then Exit Sub
                    Dim P3ds As New List(Of Point3d)
                    Dim Spacing As Double = PDR.Value
                    GenRegistry.RegPutValue("C3DTools", "SurElvLab", "AddInc", Spacing)
                    Dim EIDs As New ObjectIdCollection(PSR.Value.GetObjectIds)
                    ' Points from all picked entities are pooled first so PurgeDups can work
                    ' across entities and not only within one.
                    For Each EID As ObjectId In EIDs
                        Dim Ent As Autodesk.AutoCAD.DatabaseServices.Entity = EID.GetObject(OpenMode.ForRead)
                        Dim P3Ds2 As List(Of Point3d) = SupExtEntity.Points(Ent, Spacing)
                        P3ds.AddRange(P3Ds2.ToArray)
                    Next
                    Call SupExtPoint3d.PurgeDups(P3ds, False)
                    For Each P3d As Point3d In P3ds
                        ' Each remaining point becomes a one-point label; only XY is used, so
                        ' point elevations have no effect.
                        Cogo.SurfaceSlopeLabel.Create(SfcID, SupExtPoint3d.To2D(P3d))
                    Next
'
                Case "CONVERT"
                    Call ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")
                    ' Entity type names in a code 0 filter are comma-separated, so one filter
                    ' admits all six kinds; the branches below handle each type by its position or
                    ' end points.
                    TVs.SetValue(New TypedValue(0, "AECC_COGO_POINT,INSERT,LEADER,LINE,POINT,TEXT"), 0)
                    Dim PSR As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(TVs))
                    If PSR.Status <> PromptStatus.OK Then Exit Sub
'
                    Dim LIDs As New List(Of ObjectId)
                    Dim LabelIDs As New List(Of ObjectId)
                    Dim KinsToo As Boolean
                    Dim TVs2 As New List(Of TypedValue)
                    TVs2.Add(New TypedValue(0, "MTEXT"))
                    Dim ESF As New SelectionFilter(TVs2.ToArray)
                    ' Every MText in the drawing is a candidate slope text for a picked leader; if
                    ' there are none, leaders produce no label at all.
                    Dim PSR2 As PromptSelectionResult = ActEdt.SelectAll(ESF)
                    If PSR2.Status = PromptStatus.OK Then LabelIDs.AddRange(PSR2.Value.GetObjectIds)
                    ' When DELOBJ is nonzero, each picked source object is queued for erasing
                    ' along with any matched slope texts; when it is zero, the source objects
                    ' stay.
                    KinsToo = CBool(IIf(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DELOBJ") = 0, False, True))
                    For Each PickedID As ObjectId In PSR.Value.GetObjectIds
                        Dim P2Ds As New List(Of Point2d)
                        ' Each picked object contributes zero, one or two points; the count
                        ' decides below whether a one-point or two-point label is made.
                        Dim Obj As Autodesk.AutoCAD.DatabaseServices.Entity = Trn.GetObject(PickedID, OpenMode.ForWrite)
                        If TypeOf Obj Is BlockReference Then
                            Dim BR As BlockReference = CType(Obj, BlockReference)
                            Call P2Ds.Add(SupExtPoint3d.To2D(BR.Position))
                        ElseIf TypeOf Obj Is Leader Then
                            If LabelIDs.Count > 0 Then
                                Dim LD As Leader = CType(Obj, Leader)
                                Dim sPt As Point3d = LD.StartPoint
                                Dim ePt As Point3d = LD.EndPoint
                                ' The leader midpoint is the reference for finding its text and
                                ' for the one-point placement.
                                Dim hPt As Point3d = SupExtPoint3d.HalfWayTo(sPt, ePt)
                                Dim LabelID As ObjectId = ObjectId.Null
                                ' A text qualifies only if it is on the leader's layer and its
                                ' insertion point lies within one text height of the midpoint; the
                                ' first such text decides the outcome and the loop stops there,
                                ' matched or not.
                                For Each ItmaID As ObjectId In LabelIDs
                                    Dim Itma As MText = ItmaID.GetObject(OpenMode.ForRead)
                                    If Itma.LayerId = LD.LayerId Then
                                        Dim Distance As Double = SupExtMath.Distance(hPt, Itma.Location, False)
                                        If Distance < Itma.TextHeight Then
                                            ' The text is read as a percentage: "2.5%" becomes 2.5
                                            ' and is compared with surface slopes scaled by 100.
                                            Dim Slope As String = Itma.Text.Replace("%", "")
                                            Dim SlopeVal As Double = GenStrings.ToDouble(Slope)
                                            ' Surface slope at the midpoint as a percentage; e.g.
                                            ' 0.0251 gives 2.51, which is within 0.1 of a text
                                            ' value of 2.5, so the text is taken as a one-point
                                            ' label at the midpoint.
                                            Dim SlopeAct As Double = GenDouble.MultiplyBy(Sfc.FindSlopeAtXY(hPt.X, hPt.Y), 100)
                                            ' Both leader ends are given surface elevations before
                                            ' SlopeTo measures the end-to-end grade, so the second
                                            ' test compares the text with the slope between the
                                            ' two surface points.
                                            SupExtPoint3d.SetElevAbsolute(sPt, Sfc.FindElevationAtXY(sPt.X, sPt.Y))
                                            SupExtPoint3d.SetElevAbsolute(ePt, Sfc.FindElevationAtXY(ePt.X, ePt.Y))
                                            Dim Slop2 As Double = GenDouble.MultiplyBy(SupExtPoint3d.SlopeTo(sPt, ePt), 100)
                                            If GenDouble.FuzzEqual(SlopeVal, SlopeAct, 0.1) = True Then
                                                LabelID = Itma.ObjectId
                                                LIDs.Add(Itma.ObjectId)
                                                Call P2Ds.Add(SupExtPoint3d.To2D(hPt)) : Exit For
                                            ElseIf GenDouble.FuzzEqual(SlopeVal, Slop2, 0.1) Then
                                                LabelID = Itma.ObjectId
                                                LIDs.Add(Itma.ObjectId)
                                                Call P2Ds.Add(SupExtPoint3d.To2D(ePt))
                                                Call P2Ds.Add(SupExtPoint3d.To2D(sPt))
                                                Exit For
                                            Else
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Next
                                ' A matched text is taken out of the candidates so it cannot also
                                ' be claimed by another leader later in the selection.
                                If LabelID.IsValid = True Then
                                    LabelIDs.Remove(LabelID)
                                Else
                                    ' With no matching text, the leader still becomes a two-point
                                    ' label between its ends; the order is the same end-then-start
                                    ' as in a text match.
                                    Call P2Ds.Add(SupExtPoint3d.To2D(ePt))
                                    Call P2Ds.Add(SupExtPoint3d.To2D(sPt))
                                End If
                            End If
                        ElseIf TypeOf Obj Is Line Then
                            Dim LD As Line = CType(Obj, Line)
                            Call P2Ds.Add(SupExtPoint3d.To2D(LD.StartPoint))
                            Call P2Ds.Add(SupExtPoint3d.To2D(LD.EndPoint))
                        ElseIf TypeOf Obj Is MText Then
                            Dim MT As MText = CType(Obj, MText)
                            Call P2Ds.Add(SupExtPoint3d.To2D(MT.Location))
                        ElseIf TypeOf Obj Is DBPoint Then
                            Dim DP As DBPoint = CType(Obj, DBPoint)
                            Call P2Ds.Add(SupExtPoint3d.To2D(DP.Position))
                        ElseIf TypeOf Obj Is DBText Then
                            Dim DT As DBText = CType(Obj, DBText)
                            Call P2Ds.Add(SupExtPoint3d.To2D(DT.Position))
                        ElseIf TypeOf Obj Is Cogo.CogoPoint Then
                            Dim CP As Cogo.CogoPoint = CType(Trn.GetObject(PickedID, OpenMode.ForWrite), Cogo.CogoPoint)
                            ' Cogo points are placed by easting and northing, which fill X and Y.
                            Call P2Ds.Add(New Point2d(CP.Easting, CP.Northing))
                        End If
                        ' Zero points (a leader when the drawing has no MText) creates nothing;
                        ' one point makes a one-point label and two make a two-point label with
                        ' the first point as the primary location.
                        Select Case P2Ds.Count
                            Case 1
                                Call Cogo.SurfaceSlopeLabel.Create(SfcID, P2Ds(0))
                            Case 2
                                Call Cogo.SurfaceSlopeLabel.Create(SfcID, P2Ds(0), P2Ds(1))
                        End Select
                        ' The picked object is queued for erasing even when it produced no label.
                        If KinsToo = True Then Call LIDs.Add(PickedID)
                    Next PickedID
                    ' Matched texts and, under DELOBJ, the picked sources are erased together
                    ' after all labels exist, so no erase can disturb the loop over the selection.
                    Call SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, LIDs)
'
                Case "EXPORT"
                    ReDim TVs(0)
                    Call ActEdt.WriteMessage(vbLf & "DS> Select Slope Labels ...")
                    ' Restricts the pick to slope label objects; labels from other surfaces are
                    ' then filtered by FeatureId.
                    TVs.SetValue(New TypedValue(0, "AECC_SURFACE_SLOPE_LABEL"), 0)
                    Dim PSR As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(TVs))
                    If PSR.Status <> PromptStatus.OK Then Exit Sub
                    Using OFD As New SaveFileDialog
                        OFD.Filter = "Data Table Zip (*.dtz)|*.dtz"
                        OFD.Title = "Specify Output File"
                        ' Suggests the drawing's own path with the .dtz extension as the output
                        ' name.
                        OFD.FileName = Path.ChangeExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt), ".dtz")
                        If OFD.ShowDialog() = DialogResult.OK Then
                            Dim DT As DataTable = New DataTable
                            ' This table name acts as the format tag; the IMPORT branch only reads
                            ' files whose table carries exactly this name.
                            DT.TableName = "AlreMexSlopeLabels8.0"
                            DT.Columns.Add("NumPts", GetType(Integer))
                            DT.Columns.Add("PriNor", GetType(Double))
                            DT.Columns.Add("PriEas", GetType(Double))
                            DT.Columns.Add("SecNor", GetType(Double))
                            DT.Columns.Add("SecEas", GetType(Double))
                            DT.Columns.Add("StyNam", GetType(String))
                            ' Only labels on the picked surface are written; any other label is
                            ' skipped, and a single warning is shown after the command ends.
                            For Each LID As ObjectId In PSR.Value.GetObjectIds
                                Dim DR As DataRow = DT.NewRow()
                                Dim SSL As Cogo.SurfaceSlopeLabel = LID.GetObject(OpenMode.ForWrite)
                                If SSL.FeatureId = SfcID Then
                                    ' Northing is stored from Y and easting from X, and IMPORT
                                    ' rebuilds points as (easting, northing) to match.
                                    DR.Item("PriNor") = SSL.Location.Y
                                    DR.Item("PriEas") = SSL.Location.X
                                    ' One-point rows carry 0.0 in the secondary columns; only
                                    ' NumPts tells a reader whether those columns mean anything.
                                    If SSL.SlopeLabelType = SurfaceSlopeLabelType.OnePoint Then
                                        DR.Item("NumPts") = 1
                                        DR.Item("SecNor") = 0.0
                                        DR.Item("SecEas") = 0.0
                                    ElseIf SSL.SlopeLabelType = SurfaceSlopeLabelType.TwoPoint Then
                                        DR.Item("NumPts") = 2
                                        DR.Item("SecNor") = SSL.Location2.Y
                                        DR.Item("SecEas") = SSL.Location2.X
                                    End If
                                    ' The style is saved by name, so on import it can be matched
                                    ' against the styles defined in the target drawing.
                                    DR.Item("StyNam") = SSL.StyleName
                                    DT.Rows.Add(DR)
                                Else
                                    ErrMsg = "DS> One or more labels did not belong to the selected surface."
                                End If
                            Next
                            Call GenDataTable.SaveData(DT, OFD.FileName)
                        End If
                    End Using
'
                Case "HIGH", "LOW"
                    ' PTS holds every face slope for the min/max search; PtSlps pairs each slope
                    ' with the place a label would go.
                    Dim PTI As Double = 0
                    Dim PTS As New List(Of Double)
                    Dim PtSlps As New List(Of KeyValuePair(Of Point3d, Double))
                    Call SupExtEditor.EchoString(ActEdt, "DS> Evaluating Surface [" & Sfc.Name & "] ...", False)
                    Call GenSystem.DoEvents()
                    ' The branch is chosen by comparing the result of SplitLast on the full
                    ' runtime type name with the short class names; any other text adds no faces,
                    ' leaving both lists empty.
                    Select Case GenStrings.SplitLast(Sfc.GetType.ToString, "")
                        Case "TinSurface"
                            Dim TIN As TinSurface = CType(Sfc, TinSurface)
                            For Each TST As TinSurfaceTriangle In TIN.Triangles
                                Dim PT1 As Point3d = TST.Vertex1.Location
                                Dim PT2 As Point3d = TST.Vertex2.Location
                                Dim PT3 As Point3d = TST.Vertex3.Location
                                ' Each TIN triangle is wrapped in the Triangle type to get its
                                ' slope; the point that TSG(-1) returns becomes the label location
                                ' for that face.
                                Dim TSG As New Triangle(PT1, PT2, PT3, 0)
                                Dim Slope As Double = TSG.Slope
                                Dim PT3d As Point3d = TSG(-1)
                                Call PTS.Add(Slope)
                                Call PtSlps.Add(New KeyValuePair(Of Point3d, Double)(PT3d, Slope))
                            Next TST
                        Case "GridSurface"
                            Dim GS As GridSurface = CType(Sfc, GridSurface)
                            For Each GSC As GridSurfaceCell In GS.Cells
                                ' Invalid cells are skipped so they add neither a slope nor a
                                ' location.
                                If GSC.IsValid = True Then
                                    Dim PT1 As Point3d = GSC.BottomLeftVertex.Location
                                    Dim PT2 As Point3d = GSC.TopLeftVertex.Location
                                    Dim PT3 As Point3d = GSC.TopRightVertex.Location
                                    Dim PT4 As Point3d = GSC.BottomRightVertex.Location
                                    ' The cell is split along its top-left to bottom-right
                                    ' diagonal and the two triangle slopes are averaged; e.g. 0.04
                                    ' and 0.06 give 0.05 for the cell.
                                    Dim TSG1 As New Triangle(PT2, PT3, PT4, 0)
                                    Dim TSG2 As New Triangle(PT4, PT1, PT2, 0)
                                    Dim Slop1 As Double = TSG1.Slope
                                    Dim Slop2 As Double = TSG2.Slope
                                    Dim Slope As Double = (Slop1 + Slop2) / 2
                                    Call PTS.Add(Slope)
                                    Dim P3Ds As New List(Of Point3d)({PT1, PT2, PT3, PT4})
                                    ' The label goes at the plain average of the four corners.
                                    Dim PT3d As Point3d = SupExtPoint3d.Centroid(P3Ds, SupExtPoint3d.CentroidMethod.Average)
                                    Call PtSlps.Add(New KeyValuePair(Of Point3d, Double)(PT3d, Slope))
                                End If
                            Next GSC
                    End Select
                    ' Only one extreme is sought per run, according to the keyword picked.
                    If PKR.StringResult.ToUpper = "LOW" Then
                        PTI = GenDouble.Minimum(PTS)
                    ElseIf PKR.StringResult.ToUpper = "HIGH" Then
                        PTI = GenDouble.Maximum(PTS)
                    End If
                    Dim PT3A As New List(Of Point3d)
                    For Each KVP As KeyValuePair(Of Point3d, Double) In PtSlps
                        ' Every face within 1e-8 of the extreme gets a label, so ties (e.g.
                        ' several flat faces sharing the minimum) each receive one.
                        If GenDouble.FuzzEqual(KVP.Value, PTI, 0.00000001) = True Then PT3A.Add(KVP.Key)
                    Next
                    Call SupExtEditor.EchoString(ActEdt, "DS> Evaluating Surface [" & Sfc.Name & "] ... Done", True)
                    For Each PT3d As Point3d In PT3A
                        Call Cogo.SurfaceSlopeLabel.Create(SfcID, SupExtPoint3d.To2D(PT3d))
                        Call SupExtEditor.EchoString(ActEdt, "DS> Label added at [" & SupExtPoint3d.ToStringXY(PT3d, "F2") & "].", True)
                    Next
                    ' The count reports how many faces shared the extreme value, which can be more
                    ' than one.
                    Call SupExtEditor.EchoString(ActEdt, "DS> Total of [" & PT3A.Count.ToString & "] ... Labels Added.", True)
'
                Case "IMPORT"
                    Using OFD As New OpenFileDialog
                        ' Filter positions 1 to 4 share the same extensions and differ only in how
                        ' a line is split and which coordinate comes first; position 5 is the data
                        ' table format.
                        OFD.Filter = "Ascii X,Y,Z File|*.asc;*.csv;*.txt|Ascii X Y Z File|*.asc;*.csv;*.txt|" &
                                    "Ascii Y,X,Z File|*.asc;*.csv;*.txt|Ascii Y X Z File|*.asc;*.csv;*.txt|Data Table Zip (*.dtz)|*.dtz"
                        ' The data table format is preselected, and the index the user leaves
                        ' selected decides how the file is parsed below.
                        OFD.FilterIndex = 5
                        If OFD.ShowDialog() = DialogResult.OK Then
                            Dim FileLoc As String = OFD.FileName
                            If OFD.FilterIndex = 5 Then
                                Dim Dta As CivilDocument = CivilApplication.ActiveDocument
                                ' Maps style names in the drawing to their ids so imported rows
                                ' can get their style back by name.
                                Dim SSL As Dictionary(Of String, ObjectId) = CivCommon.SurfaceSlopeLabelDictionary(Dta)
                                Dim DT As DataTable = New DataTable
                                Call GenDataTable.LoadData(DT, OFD.FileName)
                                ' A file whose table carries any other name is ignored without a
                                ' message.
                                If DT.TableName = "AlreMexSlopeLabels8.0" Then
                                    For Each DR As DataRow In DT.Rows
                                        Dim CurID As ObjectId = ObjectId.Null
                                        ' Rows are rebuilt as (easting, northing), the reverse of
                                        ' the column order on export.
                                        If DR.Item("NumPts") = 1 Then
                                            Dim P1 As New Point2d(DR.Item("PriEas"), DR.Item("PriNor"))
                                            CurID = Cogo.SurfaceSlopeLabel.Create(SfcID, P1)
                                        ElseIf DR.Item("NumPts") = 2 Then
                                            Dim P1 As New Point2d(DR.Item("PriEas"), DR.Item("PriNor"))
                                            Dim P2 As New Point2d(DR.Item("SecEas"), DR.Item("SecNor"))
                                            CurID = Cogo.SurfaceSlopeLabel.Create(SfcID, P1, P2)
                                        End If
                                        ' The saved style is applied only when a style of that
                                        ' name exists here; otherwise the label keeps the default
                                        ' it was created with.
                                        If SSL.ContainsKey(DR.Item("StyNam")) = True Then
                                            Dim CurObj As SurfaceSlopeLabel = CurID.GetObject(OpenMode.ForWrite)
                                            CurObj.StyleId = SSL.Item(DR.Item("StyNam"))
                                        End If
                                    Next DR
                                End If
                            Else
                                Using SR As StreamReader = New StreamReader(FileLoc, System.Text.Encoding.Default)
                                    Dim X, Y, Z As Double
                                    While SR.Peek >= 0
                                        Dim LIN As String = SR.ReadLine
                                        Dim PV As New List(Of String)
                                        ' Indexes 1 and 3 split on commas; 2 and 4 split on spaces
                                        ' after tabs become spaces and StripDouble runs on the
                                        ' line.
                                        If OFD.FilterIndex = 1 Or OFD.FilterIndex = 3 Then PV.AddRange(LIN.Split(","))
                                        If OFD.FilterIndex = 2 Or OFD.FilterIndex = 4 Then
                                            LIN = LIN.Replace(vbTab, " ")
                                            LIN = GenStrings.StripDouble(LIN)
                                            PV.AddRange(LIN.Split(" "))
                                        End If
                                        ' Lines that do not split into exactly three numeric fields are
                                        ' skipped. The Z value does not affect the label, which is
                                        ' placed by XY.
                                        If PV.Count = 3 AndAlso IsNumeric(PV(0)) AndAlso IsNumeric(PV(1)) AndAlso IsNumeric(PV(2)) Then
                                            ' Indexes 1 and 2 read X first; 3 and 4 read Y first,
                                            ' e.g. "1000.0,2000.0,50" under index 3 gives Y=1000
                                            ' and X=2000.
                                            If OFD.FilterIndex = 1 Or OFD.FilterIndex = 2 Then
                                                Y = CDbl(PV(1)) : X = CDbl(PV(0))
                                            ElseIf OFD.FilterIndex = 3 Or OFD.FilterIndex = 4 Then
                                                Y = CDbl(PV(0)) : X = CDbl(PV(1))
                                            End If
                                            Z = CDbl(PV(2))
                                            Dim P1 As New Point2d(X, Y)
                                            ' Each valid line makes a one-point label; file lines
                                            ' cannot describe two-point labels.
                                            Dim LID As ObjectId = Cogo.SurfaceSlopeLabel.Create(SfcID, P1)
                                        End If
                                    End While
                                    Call SR.Close()
                                End Using
                            End If
                        End If
                    End Using
'
                Case "LIST"
                    ReDim TVs(0)
                    Call ActEdt.WriteMessage(vbLf & "DS> Select Slope Labels ...")
                    TVs.SetValue(New TypedValue(0, "AECC_SURFACE_SLOPE_LABEL"), 0)
                    Dim PSR As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(TVs))
                    If PSR.Status <> PromptStatus.OK Then Exit Sub
                    Dim FoundTwo As Boolean = False
                    Using ODG As New DataGridView
                        ODG.AllowUserToAddRows = False
                        ODG.RowHeadersVisible = False
                        ODG.Columns.Add("COL001", "PriNorth")
                        ODG.Columns.Add("COL002", "PriEast")
                        ODG.Columns.Add("COL003", "SecNorth")
                        ODG.Columns.Add("COL004", "SecEast")
                        ODG.Columns.Add("COL005", "Slope")
                        ODG.Columns.Add("COL006", "Style")
                        ' The Tag carries a title for the grid, built from the surface name.
                        ODG.Tag = Sfc.Name & " Slope Labels"
                        For Each LID As ObjectId In PSR.Value.GetObjectIds
                            Dim SSL As SurfaceSlopeLabel = LID.GetObject(OpenMode.ForWrite)
                            If SSL.FeatureId = SfcID Then
                                ' The slope comes from Surfaces.SlopeOf with -1 as its third
                                ' argument and is shown unsigned; "00.00" pads it, so 3.456 prints
                                ' as "03.46%".
                                Dim Slope As Double = Math.Abs(Surfaces.SlopeOf(Sfc, SSL, -1))
                                If SSL.SlopeLabelType = SurfaceSlopeLabelType.OnePoint Then
                                    ' One-point rows leave the secondary cells blank.
                                    ODG.Rows.Add({SSL.Location.Y.ToString("F2"), SSL.Location.X.ToString("F2"), "", "",
                                            Slope.ToString("00.00") & "%", SSL.StyleName})
                                ElseIf SSL.SlopeLabelType = SurfaceSlopeLabelType.TwoPoint Then
                                    Dim PT1 As Point3d = SupExtPoint2d.To3D(SSL.Location)
                                    Dim PT2 As Point3d = SupExtPoint2d.To3D(SSL.Location2)
                                    ODG.Rows.Add({PT1.Y.ToString("F2"), PT1.X.ToString("F2"), PT2.Y.ToString("F2"), PT2.X.ToString("F2"),
                                            Slope.ToString("00.00") & "%", SSL.StyleName})
                                    FoundTwo = True
                                End If
                            Else
                                ErrMsg = "DS> One or more labels did not belong to the selected surface."
                            End If
                        Next
                        ' The secondary columns are dropped when no two-point label was listed,
                        ' since they would be empty in every row.
                        If FoundTwo = False Then
                            Call ODG.Columns.Remove("COL003")
                            Call ODG.Columns.Remove("COL004")
                        End If
                        Call SupExtDataGrid.PromptOutput(ODG)
                    End Using
'
                Case "OFFSET"
                    Dim PEO2 As New PromptEntityOptions(vbLf & "DS> Select Linear Object:")
                    PEO2.SetRejectMessage(vbLf & "DS> Selection Error !")
                    ' Alignments are accepted as well as any curve; for an alignment the stations
                    ' entered below are measured on its base curve.
                    PEO2.AddAllowedClass(GetType(Alignment), False)
                    PEO2.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Curve), False)
                    Dim PER2 As PromptEntityResult = ActEdt.GetEntity(PEO2)
                    If PER2.Status <> PromptStatus.OK Then Exit Sub
                    Dim STA, EDS As Double
                    Dim Cur As Autodesk.AutoCAD.DatabaseServices.Curve = Nothing
                    Dim Ent As Autodesk.AutoCAD.DatabaseServices.Entity = PER2.ObjectId.GetObject(OpenMode.ForRead)
                    If TypeOf Ent Is Alignment Then
                        Dim ALN As Alignment = CType(Ent, Alignment)
                        ' For an alignment the prompts default to its full station range; for a
                        ' plain curve STA stays 0 and the range defaults to the whole curve
                        ' length.
                        STA = ALN.StartingStation
                        EDS = ALN.EndingStation
                        Cur = ALN.BaseCurve
                    Else
                        Cur = Ent
                        EDS = Cur.GetDistanceAtParameter(Cur.EndParam)
                    End If
                    Dim PDO As New PromptDoubleOptions(vbCrLf & "DS> Begin Station:")
                    PDO.DefaultValue = STA
                    Dim PDR As PromptDoubleResult = ActEdt.GetDouble(PDO)
                    If PDR.Status <> PromptStatus.OK Then Exit Sub
                    Dim PDO2 As New PromptDoubleOptions(vbCrLf & "DS> Ending Station:")
                    PDO2.DefaultValue = EDS
                    Dim PDR2 As PromptDoubleResult = ActEdt.GetDouble(PDO2)
                    If PDR2.Status <> PromptStatus.OK Then Exit Sub
                    Dim PDO3 As New PromptDistanceOptions(vbCrLf & "DS> Distance Interval:")
                    ' The interval cannot be zero, which would keep the station loop from
                    ' advancing.
                    PDO3.DefaultValue = GenRegistry.RegGetValue("C3DTools", "SurSlpLab", "DisInt", 100.0)
                    PDO3.AllowZero = False
                    Dim PDR3 As PromptDoubleResult = ActEdt.GetDistance(PDO3)
                    If PDR3.Status <> PromptStatus.OK Then Exit Sub
                    Dim PDO4 As New PromptDistanceOptions(vbCrLf & "DS> Left Offset:")
                    PDO4.DefaultValue = GenRegistry.RegGetValue("C3DTools", "SurSlpLab", "LftOfs", 50.0)
                    Dim PDR4 As PromptDoubleResult = ActEdt.GetDistance(PDO4)
                    If PDR4.Status <> PromptStatus.OK Then Exit Sub
                    Dim PDO5 As New PromptDistanceOptions(vbCrLf & "DS> Right Offset:")
                    PDO5.DefaultValue = GenRegistry.RegGetValue("C3DTools", "SurSlpLab", "RgtOfs", 50.0)
                    Dim PDR5 As PromptDoubleResult = ActEdt.GetDistance(PDO5)
                    If PDR5.Status <> PromptStatus.OK Then Exit Sub
                    Dim CPT As Point3d = Point3d.Origin
                    ' Offsets and interval are remembered for the next run only once every prompt
                    ' has been answered.
                    Call GenRegistry.RegPutValue("C3DTools", "SurSlpLab", "LftOfs", PDR4.Value)
                    Call GenRegistry.RegPutValue("C3DTools", "SurSlpLab", "RgtOfs", PDR5.Value)
                    Call GenRegistry.RegPutValue("C3DTools", "SurSlpLab", "DisInt", PDR3.Value)
                    ' Stations become distances along the curve by subtracting the starting
                    ' station; e.g. start 1000 with begin 1100 and end 1500 gives distances 100 to
                    ' 500.
                    Dim BS As Double = PDR.Value - STA
                    Dim ES As Double = PDR2.Value - STA
                    ' A Double For loop stops once the next step would pass ES, so the end is
                    ' labeled only when the range is a multiple of the interval; 0 to 250 by 100
                    ' gives 0, 100 and 200.
                    For Stn As Double = BS To ES Step PDR3.Value
                        Dim Ang As Double = Double.NaN
                        Dim Pt1 As Point3d = Cur.GetPointAtDist(Stn)
                        ' The direction is taken toward a point 0.01 further along; at the end
                        ' distance it looks 0.01 back and adds 180 to keep the same sense of
                        ' travel.
                        If Stn < ES Then
                            CPT = Cur.GetPointAtDist(Stn + 0.01)
                            Ang = SupExtMath.Azimuth(Pt1, CPT)
                        Else
                            CPT = Cur.GetPointAtDist(Stn - 0.01)
                            Ang = SupExtMath.Azimuth(Pt1, CPT) + 180
                        End If
                        ' The two labels sit perpendicular to the travel direction, at Ang+90 with
                        ' the left distance and Ang+270 with the right distance.
                        Dim PtL As Point3d = SupExtMath.PntPolar(Pt1, Ang + 90, PDR4.Value, Double.MinValue)
                        Call Cogo.SurfaceSlopeLabel.Create(SfcID, SupExtPoint3d.To2D(PtL))
                        Dim PtR As Point3d = SupExtMath.PntPolar(Pt1, Ang + 270, PDR5.Value, Double.MinValue)
                        Call Cogo.SurfaceSlopeLabel.Create(SfcID, SupExtPoint3d.To2D(PtR))
                    Next Stn
'
                Case "REPORT"
                    ReDim TVs(0)
                    Call ActEdt.WriteMessage(vbLf & "DS> Select Slope Labels ...")
                    TVs.SetValue(New TypedValue(0, "AECC_SURFACE_SLOPE_LABEL"), 0)
                    Dim PSR As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(TVs))
                    If PSR.Status <> PromptStatus.OK Then Exit Sub
                    Using ODG As New DataGridView
                        ODG.AllowUserToAddRows = False
                        ODG.RowHeadersVisible = False
                        ODG.Columns.Add("COL001", "NumPts")
                        ODG.Columns.Add("COL002", "PriNor")
                        ODG.Columns.Add("COL003", "PriEas")
                        ODG.Columns.Add("COL004", "SecNor")
                        ODG.Columns.Add("COL005", "SecEas")
                        ODG.Columns.Add("COL006", "SlpVal")
                        ODG.Tag = Sfc.Name & " Slope Labels"
                        For Each LID As ObjectId In PSR.Value.GetObjectIds
                            Dim SSL As SurfaceSlopeLabel = LID.GetObject(OpenMode.ForRead)
                            If SSL.FeatureId = SfcID Then
                                ' The report shows the label's displayed text from
                                ' CivCommon.AeccLabelText rather than a computed slope, so it
                                ' reflects whatever the label style renders.
                                Dim Lbl As String = CivCommon.AeccLabelText(SSL)
                                If SSL.SlopeLabelType = SurfaceSlopeLabelType.OnePoint Then
                                    ODG.Rows.Add({"1", SSL.Location.Y.ToString("0.00"), SSL.Location.X.ToString("0.00"), "", "", Lbl})
                                ElseIf SSL.SlopeLabelType = SurfaceSlopeLabelType.TwoPoint Then
                                    ODG.Rows.Add({"2", SSL.Location.Y.ToString("0.00"), SSL.Location.X.ToString("0.00"),
                                              SSL.Location2.Y.ToString("0.00"), SSL.Location2.X.ToString("0.00"), Lbl})
                                End If
                            Else
                                ErrMsg = "DS> One or more labels did not belong to the selected surface."
                            End If
                        Next
                    ' Labels not on the picked surface are left out of the grid and only raise the
                    ' shared warning.
                    Call SupExtDataGrid.PromptOutput(ODG)
                    End Using
'
                Case "STYLES"
                    ReDim TVs(0)
                    TVs.SetValue(New TypedValue(0, "AECC_SURFACE_SLOPE_LABEL"), 0)
                    Dim PSR As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(TVs))
                    If PSR.Status <> PromptStatus.OK Then Exit Sub
                    Dim ACD As CivilDocument = CivilApplication.ActiveDocument
                    ' Candidate styles are all slope label styles in the drawing; a style takes
                    ' part only if its name holds a numeric range written as "a to b".
                    Dim SlpStys As Cogo.Styles.LabelStyleCollection = ACD.Styles.LabelStyles.SurfaceLabelStyles.SlopeLabelStyles
                    Dim Dic As New Dictionary(Of ObjectId, Tuple(Of Double, Double))
                    For Each LID As ObjectId In SlpStys
                        Dim Sty As Cogo.Styles.LabelStyle = LID.GetObject(OpenMode.ForRead)
                        ' Lowercasing lets "To" and "TO" match; after StripDouble and a split on
                        ' spaces, "2 to 5 percent" gives tokens "2","to","5" and the range 2 to 5.
                        Dim SName As String = Sty.Name.ToLower
                        If SName.Contains(" to ") Then
                            SName = GenStrings.StripDouble(SName)
                            Dim Vals As New List(Of String)(SName.Split(" "))
                            Dim Indx As Integer = Vals.IndexOf("to")
                            ' Requires a token on both sides of "to"; names like "to 5" or "2 to"
                            ' are skipped.
                            If Indx > 0 And Indx < Vals.Count - 1 Then
                                If IsNumeric(Vals(Indx - 1)) = True And IsNumeric(Vals(Indx + 1)) = True Then
                                    Dim V1 As Double = GenStrings.ToDouble(Vals(Indx - 1))
                                    Dim V2 As Double = GenStrings.ToDouble(Vals(Indx + 1))
                                    ' Each style adds one entry keyed by its own id, so no style
                                    ' can be added twice.
                                    Call Dic.Add(LID, Tuple.Create(V1, V2))
                                End If
                            End If
                        End If
                    Next LID
                    If Dic.Count > 0 Then
                        For Each LID As ObjectId In PSR.Value.GetObjectIds
                            Dim SSL As SurfaceSlopeLabel = LID.GetObject(OpenMode.ForWrite)
                            If SSL.FeatureId = SfcID Then
                                ' Slope is read through Surfaces.SlopeOf with 2 as its third
                                ' argument and made unsigned, so falling and rising grades share
                                ' the same ranges.
                                Dim Slope As Double = Math.Abs(Surfaces.SlopeOf(Sfc, SSL, 2))
                                For Each KVP As KeyValuePair(Of ObjectId, Tuple(Of Double, Double)) In Dic
                                    ' Bounds are inclusive and the first matching range in the
                                    ' dictionary's order wins, so with overlapping ranges (e.g. 0
                                    ' to 2 and 2 to 5) a slope of exactly 2 takes whichever range
                                    ' came first; a label outside every range keeps its style.
                                    If Slope >= KVP.Value.Item1 And Slope <= KVP.Value.Item2 Then
                                        SSL.StyleId = KVP.Key
                                        Exit For
                                    End If
                                Next
                            Else
                                ErrMsg = "DS> One or more labels did not belong to the selected surface."
                            End If
                        Next
                    Else
                        ' Shown when no style name yields a usable range; the selected labels stay
                        ' unchanged.
                        Call EchoString(ActEdt, "DS> No Range Valued Defined !!!", True)
                    End If
            End Select
            ' One commit covers every branch, so all labels created, restyled or erased in this
            ' run are kept together.
            Call Trn.Commit()
        End Using
'
        If ErrMsg.Length > 0 Then Call EchoString(ActEdt, ErrMsg, True)
'
    End Sub

End Module
