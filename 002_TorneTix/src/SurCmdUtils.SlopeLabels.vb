' Runs an interactive slope-label command on a TIN or grid surface that the user picks first. A
' keyword then chooses one mode: add labels from picked geometry, convert drawing objects into
' labels, export labels to a data table file or import them back, list or report labels in a grid,
' label the steepest or flattest spots, place labels at offsets along a linear object, or restyle
' labels by slope ranges read from style names. Every mode works inside one transaction on the
' active database, which is committed once after the mode ends. The chosen keyword and several
' numeric inputs are written back with RegPutValue under the same keys RegGetValue reads, so they
' become the next defaults. Modes that read existing labels skip any label not attached to the
' picked surface and report that once, after the commit.
Option Explicit On
Option Infer Off

Imports System.IO
Imports System.Windows.Forms

Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports DotNetSupp

Partial Public Module SurCmdUtils

    ''' <summary>
    ''' Each mode leaves its Case with Exit Select when a prompt is cancelled, so the transaction
    ''' still reaches Commit. Cancelling the surface pick or the keyword prompt leaves with Exit Sub
    ''' instead; at that point nothing has been written, and the Using block disposes the
    ''' uncommitted transaction.
    ''' </summary>
    Public Sub SlopeLabels()

        SetCommandHelp(ActEdt(), "")

        Dim slpPrp As New PromptEntityOptions(vbLf & "DS> Select Surface: ")
        slpPrp.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Only TIN and grid surfaces can be picked; the True argument asks for an exact class
        ' match on each allowed type.
        slpPrp.AddAllowedClass(GetType(TinSurface), True)
        slpPrp.AddAllowedClass(GetType(GridSurface), True)

        Dim slpPrs As PromptEntityResult = ActEdt.GetEntity(slpPrp)
        If slpPrs.Status <> PromptStatus.OK Then Exit Sub

        Dim errStr As String = ""

        ' One-element filter buffer that Convert fills with the entity types it knows how to turn
        ' into labels.
        Dim slpFilTV(0) As TypedValue ' filter buffer
        ' The picked surface id serves two purposes: it is the owner passed to every
        ' SurfaceSlopeLabel.Create call, and it is the value compared with each label's FeatureId
        ' to reject labels from other surfaces.
        Dim slpFilID As ObjectId = slpPrs.ObjectId

        ' All reads, label creation, style changes and erasures in every mode go through this
        ' single transaction, so none of them is kept unless the Commit after the Select is
        ' reached.
        Using slpTrn As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()

            Dim slpSur As Autodesk.Civil.DatabaseServices.Surface = slpTrn.GetObject(slpFilID, OpenMode.ForRead)

            Dim doPrp As New PromptKeywordOptions(vbLf & "DS> Option:")
            doPrp.Keywords.Add("Add")
            doPrp.Keywords.Add("Convert")
            doPrp.Keywords.Add("Export")
            doPrp.Keywords.Add("High")
            doPrp.Keywords.Add("Import")
            doPrp.Keywords.Add("List")
            doPrp.Keywords.Add("loW")
            doPrp.Keywords.Add("Offset")
            doPrp.Keywords.Add("Report")
            doPrp.Keywords.Add("Styles")
            ' The default keyword is the last option stored under C3DTools/SurSlpLab/PriOpt,
            ' falling back to Add when nothing is stored yet.
            doPrp.Keywords.Default = RegGetValue("C3DTools", "SurSlpLab", "PriOpt", "Add")

            Dim doPrr As PromptResult = ActEdt.GetKeywords(doPrp)
            If doPrr.Status <> PromptStatus.OK Then Exit Sub

            ' The chosen keyword is stored before the mode runs, so it becomes the default even if
            ' the mode is cancelled later on.
            RegPutValue("C3DTools", "SurSlpLab", "PriOpt", doPrr.StringResult)

            Select Case doPrr.StringResult.ToUpper
                ' Add: collect points from any selected entities and place a one-point slope label
                ' at each distinct point.
                Case "ADD" '-------------------------------------------------------------------------

                    Dim psr As PromptSelectionResult = ActEdt.GetSelection()
                    If psr.Status <> PromptStatus.OK Then Exit Select

                    Dim dPrp As New PromptDistanceOptions(vbCrLf &
                                                          "DS> Increment Distance (0.0 for Vertices)")
                    dPrp.AllowZero = True
                    dPrp.AllowNegative = False
                    dPrp.AllowNone = True
                    ' The increment is stored under the SurElvLab key rather than SurSlpLab, so
                    ' this default is shared with whatever else reads that key. As the prompt text
                    ' states, zero asks for the entities' vertices only.
                    dPrp.DefaultValue = RegGetValue("C3DTools", "SurElvLab", "AddInc", 0.0)
                    Dim dPrr As PromptDoubleResult = ActEdt.GetDistance(dPrp)
                    If dPrr.Status <> PromptStatus.OK Then Exit Select

                    Dim pnts As List(Of Point3d) = New List(Of Point3d)
                    Dim incr As Double = dPrr.Value
                    RegPutValue("C3DTools", "SurElvLab", "AddInc", CDbl(incr))
                    Dim oids As ObjectIdCollection = New ObjectIdCollection(psr.Value.GetObjectIds())
                    For Each soid As ObjectId In oids
                        Dim sEnt As Autodesk.AutoCAD.DatabaseServices.Entity = soid.GetObject(OpenMode.ForRead)
                        ' SupExtEntity.Points turns each entity into a point list using the
                        ' increment, and the lists of all selected entities are merged into one
                        ' list.
                        Dim slPnts As List(Of Point3d) = SupExtEntity.Points(sEnt, incr)
                        pnts.AddRange(slPnts.ToArray)
                    Next
                    ' Shared endpoints are removed before labelling. Without this, two lines that
                    ' meet at a vertex would each contribute that vertex, and two labels would be
                    ' stacked on the same spot.
                    SupExtPoint3d.PurgeDups(pnts, False)

                    For Each pnt As Point3d In pnts
                        ' Only the XY position is passed; the label's slope comes from the surface
                        ' at that position, not from the Z of the source point.
                        SurfaceSlopeLabel.Create(slpFilID, SupExtPoint3d.To2D(pnt))
                    Next pnt

                Case "CONVERT" '--------------------------------------------------------------------

                    ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")
                    ' Limits the pick to COGO points, block inserts, leaders, lines, points and
                    ' single-line text. Each of these maps to one or two label positions further
                    ' down.
                    slpFilTV.SetValue(New TypedValue(CInt(DxfCode.Start),
                                                     "AECC_COGO_POINT,INSERT,LEADER,LINE,POINT,TEXT"), 0)
                    Dim slpFil As SelectionFilter = New SelectionFilter(slpFilTV)
                    Dim slpPrs1 As PromptSelectionResult = ActEdt.GetSelection(slpFil)
                    If slpPrs1.Status <> PromptStatus.OK Then Exit Select

                    Dim erasIDs As New List(Of ObjectId)
                    Dim mtxtIDs As New List(Of ObjectId)
                    Dim selTVs As New List(Of TypedValue)

                    selTVs.Add(New TypedValue(CInt(DxfCode.Start), "MTEXT"))
                    Dim selFil As SelectionFilter = New SelectionFilter(selTVs.ToArray)
                    ' Every MText in the drawing is gathered, not just the selected items, because
                    ' a leader's slope annotation is usually a separate MText that the user did
                    ' not pick.
                    Dim selPrs As PromptSelectionResult = ActEdt.SelectAll(selFil)
                    If selPrs.Status = PromptStatus.OK Then mtxtIDs.AddRange(selPrs.Value.GetObjectIds())

                    ' When DELOBJ is nonzero, each converted source object is queued for erasure
                    ' once its label exists. With DELOBJ at zero the sources are kept, although a
                    ' matched leader's MText is still queued.
                    Dim delObj As Boolean = CBool(IIf(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DELOBJ") = 0, False, True))
                    For Each soid As ObjectId In slpPrs1.Value.GetObjectIds
                        Dim pnts As New List(Of Point2d)
                        Dim slpEnt As Autodesk.AutoCAD.DatabaseServices.Entity = slpTrn.GetObject(soid, OpenMode.ForWrite)
                        ' Each supported type yields one point, which becomes a directional label,
                        ' or two points, which become a two-point label. Block references, points,
                        ' text, MText and COGO points yield their insertion or position point;
                        ' lines yield their start and end.
                        If TypeOf slpEnt Is BlockReference Then
                            Dim blkRef As BlockReference = slpEnt
                            pnts.Add(SupExtPoint3d.To2D(blkRef.Position))
                        ElseIf TypeOf slpEnt Is Leader Then
                            ' Leaders are converted only when the drawing holds at least one
                            ' MText; with none, a selected leader adds no points and produces no
                            ' label.
                            If mtxtIDs.Count > 0 Then
                                Dim ldrNow As Leader = slpEnt
                                Dim sPnt As Point3d = ldrNow.StartPoint
                                Dim ePnt As Point3d = ldrNow.EndPoint
                                Dim mPnt As Point3d = SupExtPoint3d.HalfWayTo(sPnt, ePnt)
                                Dim mtxtID2Era As ObjectId = ObjectId.Null

                                ' Candidate MText must be on the leader's layer and have its
                                ' location closer to the leader midpoint than its own text height.
                                ' The first candidate that passes both tests ends the search,
                                ' whether or not its value matches.
                                For Each mtxtid As ObjectId In mtxtIDs
                                    Dim mTxt2 As MText = mtxtid.GetObject(OpenMode.ForRead)
                                    If mTxt2.LayerId = ldrNow.LayerId Then
                                        If SupExtMath.Distance(mPnt, mTxt2.Location, False) < mTxt2.TextHeight Then
                                            ' The text is read as a percentage by removing the
                                            ' percent sign. For example, "2.5%" becomes 2.5. It is
                                            ' then compared with two surface-derived percentages.
                                            Dim devVal As Double = GenStrings.ToDouble(mTxt2.Text.Replace("%", ""))
                                            ' The first comparison value is the surface slope at
                                            ' the leader midpoint, scaled by 100. For example, a
                                            ' surface slope of 0.0253 gives 2.53, which is within
                                            ' 0.1 of 2.5, so a directional label is placed at the
                                            ' midpoint.
                                            Dim actVPe As Double = GenDouble.MultiplyBy(
                                                  slpSur.FindSlopeAtXY(mPnt.X, mPnt.Y), 100.0)
                                            ' The second comparison value drapes both leader ends
                                            ' onto the surface and takes the slope between them.
                                            ' This reproduces a slope that was annotated between
                                            ' two points rather than at one spot.
                                            SupExtPoint3d.SetElevAbsolute(sPnt, slpSur.FindElevationAtXY(sPnt.X, sPnt.Y))
                                            SupExtPoint3d.SetElevAbsolute(ePnt, slpSur.FindElevationAtXY(ePnt.X, ePnt.Y))
                                            Dim actVPr As Double = GenDouble.MultiplyBy(SupExtPoint3d.SlopeTo(sPnt, ePnt), 100.0)
                                            If GenDouble.FuzzEqual(devVal, actVPe, 0.1) Then
                                                mtxtID2Era = mTxt2.ObjectId
                                                erasIDs.Add(mTxt2.ObjectId)
                                                pnts.Add(SupExtPoint3d.To2D(mPnt))
                                                Exit For
                                            ElseIf GenDouble.FuzzEqual(devVal, actVPr, 0.1) Then
                                                mtxtID2Era = mTxt2.ObjectId
                                                erasIDs.Add(mTxt2.ObjectId)
                                                pnts.Add(SupExtPoint3d.To2D(ePnt))
                                                pnts.Add(SupExtPoint3d.To2D(sPnt))
                                                Exit For
                                            Else
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Next
                                ' A matched MText is dropped from the candidate list, so a later
                                ' leader cannot claim the same annotation. Leaders with no matched
                                ' text still become two-point labels between their ends.
                                If mtxtID2Era.IsValid Then
                                    mtxtIDs.Remove(mtxtID2Era)
                                Else
                                    pnts.Add(SupExtPoint3d.To2D(ePnt))
                                    pnts.Add(SupExtPoint3d.To2D(sPnt))
                                End If
                            End If
                        ElseIf TypeOf slpEnt Is Line Then
                            Dim linEnt As Line = slpEnt
                            pnts.Add(SupExtPoint3d.To2D(linEnt.StartPoint))
                            pnts.Add(SupExtPoint3d.To2D(linEnt.EndPoint))
                        ElseIf TypeOf slpEnt Is MText Then
                            Dim mTxt As MText = slpEnt
                            pnts.Add(SupExtPoint3d.To2D(mTxt.Location))
                        ElseIf TypeOf slpEnt Is DBPoint Then
                            Dim dbPnt As DBPoint = slpEnt
                            pnts.Add(SupExtPoint3d.To2D(dbPnt.Position))
                        ElseIf TypeOf slpEnt Is DBText Then
                            Dim dbTxt As DBText = slpEnt
                            pnts.Add(SupExtPoint3d.To2D(dbTxt.Position))
                        ElseIf TypeOf slpEnt Is Autodesk.Civil.DatabaseServices.CogoPoint Then
                            ' The COGO point is reopened with its Civil type so its easting and
                            ' northing can be read directly as the label position.
                            Dim sCP As Autodesk.Civil.DatabaseServices.CogoPoint =
                                  slpTrn.GetObject(soid, OpenMode.ForWrite)
                            pnts.Add(New Point2d(sCP.Easting, sCP.Northing))
                        End If
                        ' One point produces a directional label and two points produce a
                        ' two-point label. Any other count, such as a leader that found no MText
                        ' list, creates nothing.
                        Select Case pnts.Count
                            Case 1
                                SurfaceSlopeLabel.Create(slpFilID, pnts(0))
                            Case 2
                                SurfaceSlopeLabel.Create(slpFilID, pnts(0), pnts(1))
                        End Select
                        If delObj Then erasIDs.Add(soid)
                    Next
                    ' Erasure comes after the loop, so the queued MText and source objects are no
                    ' longer needed by any later leader or position lookup in this pass.
                    Call ObjectErase(ActDbs(), erasIDs)

                ' Export: write the selected labels of this surface to a zipped data table that
                ' Import can read back.
                Case "EXPORT" '---------------------------------------------------------------------

                    Dim labFilTV(0) As TypedValue
                    ActEdt.WriteMessage(vbLf & "DS> Select Slope Labels ...")
                    labFilTV.SetValue(New TypedValue(CInt(DxfCode.Start),
                                                     "AECC_SURFACE_SLOPE_LABEL"), 0)
                    Dim slpFil As SelectionFilter = New SelectionFilter(labFilTV)
                    Dim slpPrs1 As PromptSelectionResult = ActEdt.GetSelection(slpFil)

                    If slpPrs1.Status <> PromptStatus.OK Then Exit Select

                    Using slsFiD As New SaveFileDialog
                        slsFiD.Filter = "Data Table Zip (*.dtz)|*.dtz"
                        slsFiD.Title = "Specify Output File"
                        ' The suggested output path is the drawing's full path with its extension
                        ' replaced by .dtz.
                        slsFiD.FileName = System.IO.Path.ChangeExtension(DwgFull(ActEdt()), ".dtz")
                        If slsFiD.ShowDialog = DialogResult.OK Then

                            Dim dtbSlp As New DataTable
                            ' Import checks this table name and ignores any file whose table
                            ' carries a different one, so both sides must use the same literal.
                            dtbSlp.TableName = "AlreMexSlopeLabels8.0"
                            dtbSlp.Columns.Add("NumPts", GetType(Integer))
                            dtbSlp.Columns.Add("PriNor", GetType(Double))
                            dtbSlp.Columns.Add("PriEas", GetType(Double))
                            dtbSlp.Columns.Add("SecNor", GetType(Double))
                            dtbSlp.Columns.Add("SecEas", GetType(Double))
                            dtbSlp.Columns.Add("StyNam", GetType(String))

                            Dim slpObjs() As ObjectId = slpPrs1.Value.GetObjectIds
                            For Each slpID As ObjectId In slpObjs

                                Dim dRow As DataRow = dtbSlp.NewRow()
                                Dim slpLab As SurfaceSlopeLabel = slpID.GetObject(OpenMode.ForWrite)
                                ' Labels attached to another surface are not written; only the
                                ' warning text is kept and shown after the commit.
                                If slpLab.FeatureId = slpFilID Then

                                    ' North is taken from Y and east from X. Import reverses this
                                    ' mapping when it rebuilds the points.
                                    dRow("PriNor") = slpLab.Location.Y
                                    dRow("PriEas") = slpLab.Location.X

                                    ' Directional labels store zero for the secondary point.
                                    ' Two-point labels store Location2 there, and NumPts tells
                                    ' Import which Create overload to use.
                                    If slpLab.SlopeLabelType = SurfaceSlopeLabelType.Direction Then
                                        dRow("NumPts") = 1
                                        dRow("SecNor") = 0.0
                                        dRow("SecEas") = 0.0
                                    ElseIf slpLab.SlopeLabelType = SurfaceSlopeLabelType.TwoPointMethod Then
                                        dRow("NumPts") = 2
                                        dRow("SecNor") = slpLab.Location2.Y
                                        dRow("SecEas") = slpLab.Location2.X
                                    End If
                                    dRow("StyNam") = slpLab.StyleName
                                    dtbSlp.Rows.Add(dRow)
                                Else
                                    errStr = "DS> One or more labels did not belong to the " &
                                             "selected surface."
                                End If
                            Next
                            ' GenDataTable.SaveData writes the table to the chosen file; rows are
                            ' only written when the dialog was confirmed.
                            Call GenDataTable.SaveData(dtbSlp, slsFiD.FileName)
                        End If
                    End Using

                ' High/Low: sample the slope of every surface facet, then add a directional label
                ' at each facet whose slope equals the extreme value.
                Case "HIGH", "LOW" '----------------------------------------------------------------

                    Dim slpVrr As Double = 0.0
                    Dim slpVls As New List(Of Double)
                    Dim slpVlp As New List(Of KeyValuePair(Of Point3d, Double))
                    Call EchoString(ActEdt, "DS> Evaluating Surface [" & slpSur.Name & "] ...", False)
                    Call GenSystem.DoEvents()
                    ' The runtime type name picks the sampling method; a name other than these two
                    ' adds no samples.
                    Select Case slpSur.GetType.ToString.SplitLast("")

                        Case "TinSurface"

                            Dim tinSfc As TinSurface = slpSur
                            For Each ts As TinSurfaceTriangle In tinSfc.Triangles
                                Dim p1 As Point3d = ts.Vertex1.Location
                                Dim p2 As Point3d = ts.Vertex2.Location
                                Dim p3 As Point3d = ts.Vertex3.Location
                                ' Each TIN triangle gives one sample: the slope of the plane
                                ' through its three vertices, placed at the triangle centroid.
                                Dim trgl As Triangle = New Triangle(p1, p2, p3, 0)
                                Dim slpVlu As Double = trgl.Slope()
                                Dim slpPnt As Point3d = trgl.Item(Triangle.PointSetting.Centroid)
                                slpVls.Add(slpVlu)
                                slpVlp.Add(New KeyValuePair(Of Point3d, Double)(slpPnt, slpVlu))
                            Next

                        Case "GridSurface"

                            Dim gndSfc As GridSurface = slpSur
                            For Each gndCll As GridSurfaceCell In gndSfc.Cells
                                ' Only valid grid cells are sampled, so cells without data do not
                                ' contribute samples.
                                If gndCll.IsValid Then
                                    Dim p1 As Point3d = gndCll.BottomLeftVertex.Location
                                    Dim p2 As Point3d = gndCll.TopLeftVertex.Location
                                    Dim p3 As Point3d = gndCll.TopRightVertex.Location
                                    Dim p4 As Point3d = gndCll.BottomRightVertex.Location
                                    Dim trg1 As Triangle = New Triangle(p1, p2, p3, 0)
                                    ' Each cell is split along its bottom-left to top-right
                                    ' diagonal into two triangles, and the cell slope is their
                                    ' mean. For example, triangle slopes of 0.04 and 0.06 give a
                                    ' cell value of 0.05, placed at the average of the four
                                    ' corners.
                                    Dim trg2 As Triangle = New Triangle(p3, p4, p1, 0)
                                    Dim slp1 As Double = trg1.Slope()
                                    Dim slp2 As Double = trg2.Slope()
                                    Dim slpVlu As Double = (slp1 + slp2) / 2.0
                                    Dim slpPnt As Point3d = Centroid(New List(Of Point3d)({p1, p2, p3, p4}),
                                                                     CentroidMethod.Average)
                                    slpVls.Add(slpVlu)
                                    slpVlp.Add(New KeyValuePair(Of Point3d, Double)(slpPnt, slpVlu))
                                End If
                            Next

                    End Select

                    ' The extreme value is the minimum slope for Low and the maximum for High,
                    ' taken over the samples just collected.
                    If doPrr.StringResult.ToUpper = "LOW" Then
                        slpVrr = DotNetSupp.GenDouble.Minimum(slpVls)
                    ElseIf doPrr.StringResult = "High" Then
                        slpVrr = DotNetSupp.GenDouble.Maximum(slpVls)
                    End If

                    Dim slpPnt2Add As New List(Of Point3d)
                    For Each kvp As KeyValuePair(Of Point3d, Double) In slpVlp
                        ' Every sample within 1e-8 of the extreme is labelled, so a flat area or
                        ' repeated facets can produce several labels rather than one.
                        If GenDouble.FuzzEqual(kvp.Value, slpVrr, 0.00000001) Then slpPnt2Add.Add(kvp.Key)
                    Next
                    Call EchoString(ActEdt, "DS> Evaluating Surface [" & slpSur.Name & "] ... Done", True)
                    For Each gndPnt As Point3d In slpPnt2Add
                        SurfaceSlopeLabel.Create(slpFilID, SupExtPoint3d.To2D(gndPnt))
                        Call EchoString(ActEdt, "DS> Label added at [" & SupExtPoint3d.ToStringXY(gndPnt, "F2") & "].", True)
                    Next
                    Call EchoString(ActEdt, "DS> Total of [" & slpPnt2Add.Count.ToString & "] ... Labels Added.", True)

                ' Import: create labels either from a table written by Export or from plain
                ' coordinate text files.
                Case "IMPORT" '---------------------------------------------------------------------

                    Using slpOpD As New OpenFileDialog
                        slpOpD.Filter = "Ascii X,Y,Z File|*.asc;*.csv;*.txt|" &
                                        "Ascii X Y Z File|*.asc;*.csv;*.txt|" &
                                        "Ascii Y,X,Z File|*.asc;*.csv;*.txt|" &
                                        "Ascii Y X Z File|*.asc;*.csv;*.txt|" &
                                        "Data Table Zip (*.dtz)|*.dtz"
                        ' The fifth filter, the .dtz table, is preselected. The filter index the
                        ' user ends on also decides how text lines are split and which column
                        ' holds X.
                        slpOpD.FilterIndex = 5

                        If slpOpD.ShowDialog = DialogResult.OK Then

                            Dim slpFil As String = slpOpD.FileName
                            If slpOpD.FilterIndex = 5 Then

                                ' Maps label style names to style ids in the active document, so
                                ' an imported style name can be reapplied when a style of that
                                ' name exists.
                                Dim labDic As Dictionary(Of String, ObjectId) = CivCommon.SurfaceSlopeLabelDictionary(CivilApplication.ActiveDocument)

                                Dim dTab As New DataTable
                                Call GenDataTable.LoadData(dTab, slpOpD.FileName)

                                ' A file whose table name differs falls out of the Case without
                                ' creating anything and without any message.
                                If dTab.TableName = "AlreMexSlopeLabels8.0" Then

                                    For Each dRow As DataRow In dTab.Rows
                                        Dim labID As ObjectId = ObjectId.Null
                                        ' NumPts selects a directional label from the primary
                                        ' point or a two-point label from both points. Each point
                                        ' is rebuilt as (easting, northing), the reverse of how
                                        ' Export stored them.
                                        If dRow("NumPts") = 1 Then
                                            Dim labPnt As New Point2d(CDbl(dRow("PriEas")), CDbl(dRow("PriNor")))
                                            labID = SurfaceSlopeLabel.Create(slpFilID, labPnt)
                                        ElseIf dRow("NumPts") = 2 Then
                                            Dim labPnt As New Point2d(CDbl(dRow("PriEas")), CDbl(dRow("PriNor")))
                                            Dim labPn2 As New Point2d(CDbl(dRow("SecEas")), CDbl(dRow("SecNor")))
                                            labID = SurfaceSlopeLabel.Create(slpFilID, labPnt, labPn2)
                                        End If
                                        ' When the stored style name is not in the dictionary, the
                                        ' label keeps the style that Create gave it.
                                        If labDic.ContainsKey(CStr(dRow("StyNam"))) Then
                                            CType(labID.GetObject(OpenMode.ForWrite), SurfaceSlopeLabel).StyleId = labDic.Item(CStr(dRow("StyNam")))
                                        End If
                                    Next
                                    Exit Select
                                End If
                            Else
                                ' Text files are read line by line with the system default
                                ' encoding, and each accepted line becomes one directional label.
                                Using fil As New StreamReader(slpFil, System.Text.Encoding.Default)
                                    Dim ln As String
                                    While fil.Peek >= 0
                                        Dim prtNum As Double
                                        ln = fil.ReadLine
                                        Dim cCnt As Integer = slpOpD.FilterIndex
                                        Dim coord As New List(Of String)
                                        Select Case cCnt
                                            Case 1, 3 ' comma delimited
                                                coord.AddRange(ln.Split(CChar(",")))
                                            Case 2, 4 ' space delimited
                                                ' Tabs are turned into spaces and the line is passed
                                                ' through StripDouble before the split on single
                                                ' spaces. The field count test below depends on the
                                                ' split not producing extra empty fields.
                                                ln = StripDouble(ln.Replace(vbTab, " "))
                                                coord.AddRange(ln.Split(CChar(" ")))
                                        End Select
                                        ' Only lines with exactly three fields are used, so header
                                        ' lines or lines with extra fields are skipped. A
                                        ' three-field line with a non-numeric field is skipped
                                        ' too.
                                        If coord.Count = 3 AndAlso IsNumeric(coord(0)) AndAlso IsNumeric(coord(1)) AndAlso IsNumeric(coord(2)) Then
                                            Dim Ns As Double
                                            Dim Ea As Double
                                            ' Filters 1 and 2 read X,Y order and filters 3 and 4
                                            ' read Y,X order; the third field is always the
                                            ' elevation.
                                            Select Case slpOpD.FilterIndex
                                                Case 1, 2 ' X, Y, Z
                                                    Ns = CDbl(coord(1))
                                                    Ea = CDbl(coord(0))
                                                Case 3, 4 ' Y, X, Z
                                                    Ns = CDbl(coord(0))
                                                    Ea = CDbl(coord(1))
                                            End Select
                                            prtNum = CDbl(coord(2))
                                            ' Point2d takes X first, so easting goes in as X and
                                            ' northing as Y, whichever column order the file uses.
                                            Dim pntLoc As New Point2d(Ea, Ns)
                                            Dim pntId As ObjectId = SurfaceSlopeLabel.Create(slpFilID, pntLoc)
                                        End If
                                    End While
                                    fil.Close()
                                    Exit Select
                                End Using
                            End If
                        End If
                    End Using

                ' List: show the selected labels of this surface in a grid with their positions,
                ' slope magnitude and style name.
                Case "LIST" '-----------------------------------------------------------------------

                    Dim labFilTV(0) As TypedValue
                    ActEdt.WriteMessage(vbLf & "DS> Select Slope Labels ...")
                    labFilTV.SetValue(New TypedValue(CInt(DxfCode.Start),
                                                     "AECC_SURFACE_SLOPE_LABEL"), 0)
                    Dim slpFil As SelectionFilter = New SelectionFilter(labFilTV)
                    Dim slpPrs1 As PromptSelectionResult = ActEdt.GetSelection(slpFil)

                    If slpPrs1.Status <> PromptStatus.OK Then Exit Select

                    Using doDGV As New DataGridView
                        doDGV.AllowUserToAddRows = False
                        doDGV.RowHeadersVisible = False
                        doDGV.Columns.Add("COL001", "PriNorth")
                        doDGV.Columns.Add("COL002", "PriEast")
                        doDGV.Columns.Add("COL003", "SecNorth")
                        doDGV.Columns.Add("COL004", "SecEast")
                        doDGV.Columns.Add("COL005", "Slope")
                        doDGV.Columns.Add("COL006", "Style")
                        ' The grid's Tag holds a caption built from the surface name, which is
                        ' passed along with the grid to PromptOutput.
                        doDGV.Tag = slpSur.Name & " Slope Labels"

                        Dim lstTwo As Boolean = False
                        Dim slpObjs() As ObjectId = slpPrs1.Value.GetObjectIds
                        For Each slpID As ObjectId In slpObjs

                            Dim slpLab As SurfaceSlopeLabel = slpID.GetObject(OpenMode.ForWrite)
                            If slpLab.FeatureId = slpFilID Then

                                ' The slope comes from SlopeOf with the argument -1, and Math.Abs
                                ' discards the sign, so a falling slope is listed as a positive
                                ' percentage.
                                Dim slpVal As Double = Math.Abs(SlopeOf(slpSur, slpLab, -1))

                                If slpLab.SlopeLabelType = SurfaceSlopeLabelType.Direction Then
                                    doDGV.Rows.Add(slpLab.Location.Y.ToString("F2"),
                                                   slpLab.Location.X.ToString("F2"),
                                                   "", "",
                                                   slpVal.ToString("00.00") & "%",
                                                   slpLab.StyleName)
                                ElseIf slpLab.SlopeLabelType = SurfaceSlopeLabelType.TwoPointMethod Then

                                    Dim labPr1 As Point3d = SupExtPoint2d.To3D(slpLab.Location)
                                    Dim labPr2 As Point3d = SupExtPoint2d.To3D(slpLab.Location2)

                                    doDGV.Rows.Add(labPr1.Y.ToString("F2"),
                                                   labPr1.X.ToString("F2"),
                                                   labPr2.Y.ToString("F2"),
                                                   labPr2.X.ToString("F2"),
                                                   slpVal.ToString("00.00") & "%",
                                                   slpLab.StyleName)
                                    lstTwo = True
                                End If
                            Else
                                errStr = "DS> One or more labels did not belong to the " &
                                         "selected surface."
                            End If
                        Next
                        ' The secondary north/east columns are dropped when no two-point label was
                        ' listed, because every row would leave them empty.
                        If Not lstTwo Then
                            doDGV.Columns.Remove("COL003")
                            doDGV.Columns.Remove("COL004")
                        End If
                        PromptOutput(doDGV)
                    End Using

                ' Offset: walk a linear object at a fixed interval and place a directional label
                ' at a perpendicular offset on each side.
                Case "OFFSET" '---------------------------------------------------------------------

                    Dim labPrp As New PromptEntityOptions(vbLf & "DS> Select Linear Object:")
                    labPrp.SetRejectMessage(vbLf & "DS> Selection Error !")
                    Dim labPrs As PromptEntityResult = ActEdt.GetEntity(labPrp)
                    If labPrs.Status <> PromptStatus.OK Then Exit Select

                    Dim sttSta As Double
                    Dim endSta As Double
                    Dim lnObj As Curve = Nothing
                    Dim lnID As ObjectId = labPrs.ObjectId
                    Dim lnEnt As Autodesk.AutoCAD.DatabaseServices.Entity = lnID.GetObject(OpenMode.ForRead)

                    ' For an alignment, station limits come from the alignment and positions are
                    ' measured along its base curve. Any other pick is used directly as a curve,
                    ' with a start station of zero and an end equal to its length.
                    If TypeOf lnEnt Is Alignment Then
                        Dim lnAln As Alignment = lnEnt
                        sttSta = lnAln.StartingStation
                        endSta = lnAln.EndingStation
                        lnObj = lnAln.BaseCurve
                    Else
                        lnObj = lnEnt
                        endSta = lnObj.GetDistanceAtParameter(lnObj.EndParam)
                    End If

                    Dim fltPrp As New PromptDoubleOptions(vbCrLf & "DS> Begin Station:")
                    fltPrp.DefaultValue = sttSta
                    Dim fltPrr As PromptDoubleResult = ActEdt.GetDouble(fltPrp)
                    If fltPrr.Status <> PromptStatus.OK Then Exit Select

                    Dim fndPrp As New PromptDoubleOptions(vbCrLf & "DS> Ending Station:")
                    fndPrp.DefaultValue = endSta
                    Dim fndPrr As PromptDoubleResult = ActEdt.GetDouble(fndPrp)
                    If fndPrr.Status <> PromptStatus.OK Then Exit Select

                    Dim inrPrp As New PromptDistanceOptions(vbCrLf & "DS> Distance Interval:")
                    ' Interval, left offset and right offset defaults come from the registry (100,
                    ' 50 and 50 when unset), and the entered values are stored back before
                    ' labelling starts.
                    inrPrp.DefaultValue = CDbl(RegGetValue("C3DTools", "SurSlpLab", "DisInt", 100.0))
                    Dim inrPrr As PromptDoubleResult = ActEdt.GetDistance(inrPrp)
                    If inrPrr.Status <> PromptStatus.OK Then Exit Select

                    Dim lofPrp As New PromptDistanceOptions(vbCrLf & "DS> Left Offset:")
                    lofPrp.DefaultValue = CDbl(RegGetValue("C3DTools", "SurSlpLab", "LftOfs", 50.0))
                    Dim lofPrr As PromptDoubleResult = ActEdt.GetDistance(lofPrp)
                    If lofPrr.Status <> PromptStatus.OK Then Exit Select

                    Dim rofPrp As New PromptDistanceOptions(vbCrLf & "DS> Right Offset:")
                    rofPrp.DefaultValue = CDbl(RegGetValue("C3DTools", "SurSlpLab", "RgtOfs", 50.0))
                    Dim rofPrr As PromptDoubleResult = ActEdt.GetDistance(rofPrp)
                    If rofPrr.Status <> PromptStatus.OK Then Exit Select

                    Dim aZmPnt As Point3d = Point3d.Origin

                    RegPutValue("C3DTools", "SurSlpLab", "LftOfs", CDbl(lofPrr.Value))
                    RegPutValue("C3DTools", "SurSlpLab", "RgtOfs", CDbl(rofPrr.Value))
                    RegPutValue("C3DTools", "SurSlpLab", "DisInt", CDbl(inrPrr.Value))

                    ' Entered stations are converted to distances along the curve by subtracting
                    ' the object's start station. For example, an alignment starting at 1000 with
                    ' a begin station of 1100 and an end of 1300 gives distances 100 to 300. With
                    ' an interval of 100, labels are placed at 100, 200 and 300.
                    endSta = CDbl(fndPrr.Value - sttSta)
                    sttSta = CDbl(fltPrr.Value - sttSta)

                    ' The loop uses a Double step, so when the range is not an exact multiple of
                    ' the interval, the last station falls short of the end distance.
                    For lSta As Double = sttSta To endSta Step inrPrr.Value
                        Dim slpAng As Double = Double.NaN
                        Dim lftPnt As Point3d = lnObj.GetPointAtDist(lSta)
                        ' The direction at each station comes from a point 0.01 further along the
                        ' curve. At the end distance there is nothing ahead, so the point 0.01
                        ' behind is used and 180 degrees is added to keep the forward direction.
                        If lSta < endSta Then
                            aZmPnt = lnObj.GetPointAtDist(lSta + 0.01)
                            slpAng = SupExtMath.Azimuth(lftPnt, aZmPnt)
                        Else
                            aZmPnt = lnObj.GetPointAtDist(lSta - 0.01)
                            slpAng = SupExtMath.Azimuth(lftPnt, aZmPnt) + 180.0
                        End If
                        ' The two labels sit at 90 and 270 degrees from the travel direction, at
                        ' the left and right offset distances, so each station gets a pair
                        ' straddling the object.
                        Dim lftPn2 As Point3d = SupExtMath.PntPolar(lftPnt, slpAng + 90.0, lofPrr.Value, Double.MinValue)
                        SurfaceSlopeLabel.Create(slpFilID, SupExtPoint3d.To2D(lftPn2))
                        Dim rgtPnt As Point3d = SupExtMath.PntPolar(lftPnt, slpAng + 270.0, rofPrr.Value, Double.MinValue)

                        SurfaceSlopeLabel.Create(slpFilID, SupExtPoint3d.To2D(rgtPnt))
                    Next

                ' Report: tabulate the selected labels with the point count, coordinates and the
                ' label's displayed text.
                Case "REPORT" '---------------------------------------------------------------------

                    Dim labFilTV(0) As TypedValue
                    ActEdt.WriteMessage(vbLf & "DS> Select Slope Labels ...")
                    labFilTV.SetValue(New TypedValue(CInt(DxfCode.Start),
                                                     "AECC_SURFACE_SLOPE_LABEL"), 0)
                    Dim slpFil As SelectionFilter = New SelectionFilter(labFilTV)
                    Dim slpPrs1 As PromptSelectionResult = ActEdt.GetSelection(slpFil)

                    If slpPrs1.Status <> PromptStatus.OK Then Exit Select

                    Using doDGV As New DataGridView
                        doDGV.AllowUserToAddRows = False
                        doDGV.RowHeadersVisible = False
                        doDGV.Columns.Add("COL001", "NumPts")
                        doDGV.Columns.Add("COL002", "PriNor")
                        doDGV.Columns.Add("COL003", "PriEas")
                        doDGV.Columns.Add("COL004", "SecNor")
                        doDGV.Columns.Add("COL005", "SecEas")
                        doDGV.Columns.Add("COL006", "SlpVal")
                        doDGV.Tag = slpSur.Name & " Slope Labels"

                        Dim slpObjs() As ObjectId = slpPrs1.Value.GetObjectIds
                        For Each slpID As ObjectId In slpObjs
                            Dim slpLab As SurfaceSlopeLabel = slpID.GetObject(OpenMode.ForRead)
                            If slpLab.FeatureId = slpFilID Then

                                ' The last column shows the label's text as produced by
                                ' CivCommon.AeccLabelText, not a slope recomputed from the surface
                                ' as in List.
                                Dim labStr As String = CivCommon.AeccLabelText(slpLab)

                                If slpLab.SlopeLabelType = SurfaceSlopeLabelType.Direction Then
                                    doDGV.Rows.Add("1", slpLab.Location.Y.ToString("0.00"),
                                                   slpLab.Location.X.ToString("0.00"),
                                                   "", "", labStr)
                                ElseIf slpLab.SlopeLabelType = SurfaceSlopeLabelType.TwoPointMethod Then

                                    doDGV.Rows.Add("2", slpLab.Location.Y.ToString("0.00"),
                                                        slpLab.Location.X.ToString("0.00"),
                                                   slpLab.Location2.Y.ToString("0.00"),
                                                   slpLab.Location2.X.ToString("0.00"),
                                                   labStr)
                                End If
                            Else
                                errStr = "DS> One or more labels did not belong to the " &
                                         "selected surface."
                            End If
                        Next
                        PromptOutput(doDGV)
                    End Using

                ' Styles: reassign selected labels to slope label styles whose names contain a
                ' numeric range written as "low to high".
                Case "STYLES" '---------------------------------------------------------------------

                    Dim labFilTV(0) As TypedValue
                    labFilTV.SetValue(New TypedValue(CInt(DxfCode.Start), "AECC_SURFACE_SLOPE_LABEL"), 0)
                    Dim slpFil As SelectionFilter = New SelectionFilter(labFilTV)
                    Dim labPrs As PromptSelectionResult = ActEdt.GetSelection(slpFil)
                    If labPrs.Status <> PromptStatus.OK Then Exit Select

                    Dim slpStys As LabelStyleCollection = CivilApplication.ActiveDocument.Styles.LabelStyles.
                                                          SurfaceLabelStyles.SlopeLabelStyles
                    Dim slpRngs As New Dictionary(Of ObjectId, Tuple(Of Double, Double))
                    For Each sStyId As ObjectId In slpStys
                        Dim slpSty As LabelStyle = sStyId.GetObject(OpenMode.ForRead)
                        Dim labNam As String = slpSty.Name.ToLower
                        ' Style names are lowercased and split on spaces, and the words on either
                        ' side of "to" become the range. For example, "Slope 2 To 5 %" gives words
                        ' slope, 2, to, 5 and %, and so the range 2 to 5.
                        If labNam.Contains(" to ") Then
                            labNam = StripDouble(labNam)
                            Dim sinNam As List(Of String) = New List(Of String)(labNam.Split(CChar(" ")))
                            Dim toLoc As Integer = sinNam.IndexOf("to")
                            ' "to" must have a word on both sides, and both words must be numeric;
                            ' style names that fail either test are not used as ranges.
                            If toLoc > 0 And toLoc < sinNam.Count - 1 Then
                                If IsNumeric(sinNam(toLoc - 1)) And IsNumeric(sinNam(toLoc + 1)) Then
                                    Dim valLow As Double = GenStrings.ToDouble(sinNam(toLoc - 1))
                                    Dim valHgh As Double = GenStrings.ToDouble(sinNam(toLoc + 1))
                                    slpRngs.Add(sStyId, Tuple.Create(valLow, valHgh))
                                End If
                            End If
                        End If
                    Next
                    ' When no style name yields a range, no label is changed and only a message is
                    ' echoed.
                    If slpRngs.Count Then
                        Dim slpObjs() As ObjectId = labPrs.Value.GetObjectIds
                        For Each slpID As ObjectId In slpObjs
                            Dim slpLab As SurfaceSlopeLabel = slpID.GetObject(OpenMode.ForWrite)
                            If slpLab.FeatureId = slpFilID Then
                                Dim slpVal As Double = Math.Abs(SlopeOf(slpSur, slpLab, 2))
                                For Each kvp As KeyValuePair(Of ObjectId, Tuple(Of Double, Double)) In slpRngs
                                    ' The range test is inclusive at both ends, and the first
                                    ' range in dictionary order that contains the slope wins.
                                    ' Overlapping ranges therefore resolve by the order in which
                                    ' the styles were found, and a slope outside every range keeps
                                    ' its current style.
                                    If slpVal >= kvp.Value.Item1 And slpVal <= kvp.Value.Item2 Then
                                        slpLab.StyleId = kvp.Key
                                        Exit For
                                    End If
                                Next
                            Else
                                errStr = "DS> One or more labels did not belong to the selected surface."
                            End If
                        Next
                    Else
                        Call EchoString(ActEdt, "DS> No Range Valued Defined !!!", True)
                    End If

            End Select

            ' Commit runs after every mode, including modes left early through Exit Select, so
            ' labels created before a later prompt was cancelled are still kept.
            Call slpTrn.Commit()

        End Using

        ' errStr holds only the latest message assigned, so the warning appears once however many
        ' labels belonged to another surface.
        If errStr.Length Then Call EchoString(ActEdt, errStr, True)

    End Sub

End Module
