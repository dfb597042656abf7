' Provides one interactive Civil 3D command for feature lines. It can import them from a ".fef"
' text file, export selected ones to that format, or edit their elevation points by adding,
' comparing against a surface, or removing them. EditCommands asks for a chain of keyword prompts,
' first a primary option, then an elevation option, then an add option. It runs only the branch
' chosen, and each branch does all its drawing edits inside one transaction that commits at the
' end. Every prompt's default is read from the registry and the accepted answer is written back,
' so the next run offers the last choice.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp
Imports System.Windows.Forms

''' <summary>
''' Holds only EditCommands; all state lives in locals and in the registry values under the
''' "C3DTools" section.
''' </summary>
Module FeaCmdUtils

    ''' <summary>
    ''' Any cancelled or failed prompt ends the sub at once, before any transaction has started, so
    ''' a cancel never leaves a partial edit.
    ''' </summary>
    Public Sub EditCommands()

        ' Clears the command help topic for the active editor before prompting.
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Names the registry key that holds this command's remembered answers (PriOpt, ElvOpt,
        ' AppOpt, DisInt, OfsDis).
        Dim sHKey As String = "FeaEdtCmd"
        '---------------------------------------------------------------------------
        Dim oPriOpt As New PromptKeywordOptions(vbLf & "DS> Primary Option: ")
        ' The capital letters in these keywords are the shortcut a user can type, for example "X"
        ' for eXport.
        oPriOpt.Keywords.Add("Import")
        oPriOpt.Keywords.Add("Elevation")
        oPriOpt.Keywords.Add("eXport")
        ' With AllowNone set, pressing Enter returns the default keyword instead of failing the
        ' prompt.
        With oPriOpt : .AllowNone = True : End With
        ' Falls back to "Elevation" when no earlier choice is stored.
        oPriOpt.Keywords.Default = GenRegistry.RegGetValue("C3DTools", sHKey, "PriOpt", "Elevation")
        '---------------------------------------------------------------------------
        Dim oPriRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(oPriOpt)

        ' The primary choice is saved only after a successful prompt, so a cancel keeps the
        ' previous default.
        If oPriRes.Status <> PromptStatus.OK Then Exit Sub
        ' StringResult holds the full keyword text, which the Select Case below matches exactly.
        GenRegistry.RegPutValue("C3DTools", sHKey, "PriOpt", oPriRes.StringResult)

        '---------------------------------------------------------------------------
        Select Case oPriRes.StringResult
        '---------------------------------------------------------------------------
        Case "Import"
            '
            Using oFld As New OpenFileDialog
                ' Accepts only ".fef" files, the format written by the eXport branch.
                oFld.Filter = "FeatureLine Export Files (*.fef)|*.fef"
                oFld.Title = "Designate Export File"

                ' A cancelled dialog skips the import with nothing read or created.
                If oFld.ShowDialog() = DialogResult.OK Then
                    ' Encoding.Default matches the encoding the eXport branch uses when it writes
                    ' the file.
                    Using oTxt As New IO.StreamReader(oFld.FileName, System.Text.Encoding.Default)
                        ' Discards the first line of the file, the format header that export
                        ' writes as "1.0".
                        oTxt.ReadLine()

                        ' The Civil document is needed so the style collection can be checked and
                        ' extended for each imported record.
                        Dim oCivDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
                        ' All feature lines from the file are set up in one transaction. An
                        ' exception while reading (for example CInt or Double.Parse on a malformed
                        ' line) leaves the loop before Commit, and the Using block then disposes
                        ' the transaction uncommitted.
                        Using oTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            '
                            Do While oTxt.Peek >= 0
                                ' Each record starts with one line that is read and discarded
                                ' before the named fields.
                                oTxt.ReadLine()

                                ' The next six lines are read strictly in order: name, style,
                                ' description, layer, colour text, closed flag. Any extra or
                                ' missing line shifts every later field.
                                Dim sName As String = oTxt.ReadLine
                                Dim sStyle As String = oTxt.ReadLine
                                Dim sDescript As String = oTxt.ReadLine
                                Dim sLayer As String = oTxt.ReadLine
                                Dim sColor As String = oTxt.ReadLine
                                ' CBool accepts "True"/"False", which is the text Boolean.ToString
                                ' produces on export.
                                Dim bClosed As Boolean = CBool(oTxt.ReadLine)

                                ' The vertex count line drives exactly that many vertex lines
                                ' next; a count of 0 yields an empty vertex list.
                                Dim nVertices As Integer = CInt(oTxt.ReadLine)
                                Dim oVerts As New List(Of Vertex3d)
                                ' Each vertex line has the form "X,Y,Z,bulge". A line with fewer
                                ' than four comma-separated fields throws on the index.
                                For nStep = 0 To nVertices - 1
                                    Dim sVertex As String = oTxt.ReadLine
                                    Dim oValues As List(Of String) = New List(Of String)(sVertex.Split(","c))
                                    ' Values are parsed with the invariant culture, so "12.5"
                                    ' reads as twelve and a half whatever the system locale. The
                                    ' fourth value becomes the vertex bulge, where 0 means a
                                    ' straight segment.
                                    Dim vVertex As New Vertex3d(New Point3d(Double.Parse(oValues(0), System.Globalization.CultureInfo.InvariantCulture), Double.Parse(oValues(1), System.Globalization.CultureInfo.InvariantCulture), Double.Parse(oValues(2), System.Globalization.CultureInfo.InvariantCulture)), Double.Parse(oValues(3), System.Globalization.CultureInfo.InvariantCulture))
                                    oVerts.Add(vVertex)
                                Next nStep

                                ' After the vertices come a count and that many "X,Y,Z"
                                ' elevation-point lines.
                                Dim nElevations As Integer = CInt(oTxt.ReadLine)
                                Dim oElevations As New List(Of Point3d)
                                For nStep = 0 To nElevations - 1
                                    Dim sPoint As String = oTxt.ReadLine
                                    Dim oValues As List(Of String) = New List(Of String)(sPoint.Split(","c))
                                    Dim oValue As Point3d = New Point3d(Double.Parse(oValues(0), System.Globalization.CultureInfo.InvariantCulture), Double.Parse(oValues(1), System.Globalization.CultureInfo.InvariantCulture), Double.Parse(oValues(2), System.Globalization.CultureInfo.InvariantCulture))
                                    oElevations.Add(oValue)
                                Next nStep

                                ' Stays ObjectId.Null when the style line is empty or invalid, and
                                ' that null id is then assigned to StyleId below.
                                Dim oSTY As ObjectId = ObjectId.Null
                                If GenStrings.IsValid(sStyle) Then
                                    ' Adds a style of that name to the drawing when it is missing,
                                    ' so the lookup on the next line cannot fail for an unknown
                                    ' name.
                                    If Not oCivDoc.Styles.FeatureLineStyles.Contains(sStyle) Then oCivDoc.Styles.FeatureLineStyles.Add(sStyle)
                                    oSTY = oCivDoc.Styles.FeatureLineStyles(sStyle)
                                End If

                                ' Creates the feature line from the parsed vertices, name, style
                                ' and closed flag. The new object is then opened for write so its
                                ' other properties can be set.
                                Dim oFET_ObjId As ObjectId = CivFeature.FeatureAdd(oVerts, sName, sStyle, bClosed)
                                Dim oFET_Curve As FeatureLine = oFET_ObjId.GetObject(OpenMode.ForWrite)
                                With oFET_Curve
                                    ' LayerAdd returns the layer id for sLayer; -1 is passed as
                                    ' its colour argument.
                                    .LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, sLayer, -1)
                                    .Color = SupExtColor.String2Color(sColor)
                                    .StyleId = oSTY
                                    .Description = sDescript
                                End With

                                ' Elevation points are inserted only after the line exists with
                                ' all its PI vertices in place.
                                If nElevations > 0 Then
                                    For Each nPoint As Point3d In oElevations
                                        oFET_Curve.InsertElevationPoint(nPoint)
                                    Next nPoint
                                End If
                            Loop

                            ' Commits once, after the last record, so every created line becomes
                            ' permanent together.
                            oTrans.Commit()
                        End Using

                        ' Close is followed by the Using block's dispose, which releases the file
                        ' either way.
                        oTxt.Close()
                    End Using
                End If
            End Using

            '---------------------------------------------------------------------------
        Case "Elevation"
            '
            Dim oElvOpt As New PromptKeywordOptions(vbLf & "DS> Elevation Option: ")
            ' These three keywords select the elevation sub-commands handled below.
            oElvOpt.Keywords.Add("Add")
            oElvOpt.Keywords.Add("Compare")
            oElvOpt.Keywords.Add("Remove")
            With oElvOpt : .AllowNone = True : End With
            ' Defaults to "Remove" on first use.
            oElvOpt.Keywords.Default = GenRegistry.RegGetValue("C3DTools", sHKey, "ElvOpt", "Remove")
            '
            Dim oElvRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(oElvOpt)
            ' A cancel here ends the command without touching the registry value.
            If oElvRes.Status <> PromptStatus.OK Then Exit Sub
            GenRegistry.RegPutValue("C3DTools", sHKey, "ElvOpt", oElvRes.StringResult)

            '
            Select Case oElvRes.StringResult
            '
            Case "Add"

                ' The add sub-options differ only in how the candidate points along each feature
                ' line are found.
                Dim oAppOpt As New PromptKeywordOptions(vbLf & "DS> Add Option: ")
                oAppOpt.Keywords.Add("Arcs")
                oAppOpt.Keywords.Add("Crossing")
                oAppOpt.Keywords.Add("Increment")
                oAppOpt.Keywords.Add("Offset")
                oAppOpt.Keywords.Add("Surface")
                With oAppOpt : .AllowNone = True : End With
                ' Defaults to "Increment" on first use.
                oAppOpt.Keywords.Default = GenRegistry.RegGetValue("C3DTools", sHKey, "AppOpt", "Increment")
                '
                Dim oAppRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(oAppOpt)
                ' Exits before saving, so the stored add option changes only on a valid answer.
                If oAppRes.Status <> PromptStatus.OK Then Exit Sub
                GenRegistry.RegPutValue("C3DTools", sHKey, "AppOpt", oAppRes.StringResult)

                '
                Select Case oAppRes.StringResult

                ' Arcs adds elevation points only along arc segments of the chosen feature lines,
                ' spaced by the given interval.
                Case "Arcs"
                    '
                    SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Featurelines ...")
                    '
                    Dim oFltrList As New List(Of TypedValue)
                    ' The DXF start-name filter limits the selection to feature line entities.
                    oFltrList.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE"))
                    Dim oFltr As New SelectionFilter(oFltrList.ToArray)
                    '
                    Dim oValues As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(oFltr)
                    ' An empty or cancelled selection ends the command.
                    If oValues.Status <> PromptStatus.OK Then Exit Sub

                    Dim oDisOpt As New PromptDistanceOptions(vbCrLf & "DS> Distance Interval:")
                    ' Zero and negative intervals are refused by the prompt, so the Step in the
                    ' loop below is always positive.
                    With oDisOpt : .AllowZero = False : .AllowNegative = False : End With
                    ' The interval default is shared with the Increment and Surface options
                    ' through the same "DisInt" value; 10 is used when none is stored.
                    oDisOpt.DefaultValue = GenRegistry.RegGetValue("C3DTools", sHKey, "DisInt", 10R)
                    '
                    Dim oDisVal As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(oDisOpt)
                    If oDisVal.Status <> PromptStatus.OK Then Exit Sub
                    ' The interval is saved only after it has been accepted.
                    GenRegistry.RegPutValue("C3DTools", sHKey, "DisInt", oDisVal.Value)

                    '
                    Using oTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        ' Each selected feature line is handled in turn; failures on single points
                        ' do not stop the others.
                        For Each oFET_ObjId As ObjectId In oValues.Value.GetObjectIds
                            Dim oFET_Curve As FeatureLine = oFET_ObjId.GetObject(OpenMode.ForRead)
                            ' GetData returns the vertices with their bulges; a segment counts as
                            ' an arc when its start vertex has a nonzero bulge.
                            Dim oFET_Verts As List(Of Vertex3d) = GenFigures.GetData(oFET_Curve)

                            ' MidPoints supplies one point per segment, indexed by segment number,
                            ' which gives the third point needed to rebuild each arc.
                            Dim oMidPoints As List(Of Point3d) = SupExtCurve.MidPoints(oFET_Curve)
                            '
                            Dim nSteps As Integer = oFET_Verts.Count - 2
                            ' Runs over segments 0 to Count-2, pairing vertex i with vertex i+1.
                            ' With fewer than two vertices the upper bound is negative and nothing
                            ' runs.
                            For nStep = 0 To nSteps
                                Dim oStartVert As Vertex3d = oFET_Verts(nStep + 0)
                                Dim oEndedVert As Vertex3d = oFET_Verts(nStep + 1)

                                ' A straight segment (bulge exactly 0) gets no points from this
                                ' option.
                                Dim BulgeBool As Boolean = oStartVert.Bulge <> 0R
                                If BulgeBool Then
                                    ' The arc's start station along the whole feature line, so arc
                                    ' offsets can be turned into feature-line distances.
                                    Dim oStaDist As Double = oFET_Curve.GetDistAtPoint(oStartVert.Point)
                                    ' Builds a temporary arc through start, mid and end points
                                    ' only to measure it; Using disposes it afterwards.
                                    Using oArcLN As New CircularArc3d(oStartVert.Point, oMidPoints(nStep), oEndedVert.Point)
                                        ' Stations run from one interval past the arc start to one
                                        ' interval before its end. For example, start 100, arc
                                        ' length 45, interval 10: dDist1 = 110, dDist2 = 135,
                                        ' giving points at 110, 120 and 130.
                                        Dim dDist1 As Double = oStaDist + oDisVal.Value
                                        ' If the arc is shorter than two intervals, dDist2 falls
                                        ' below dDist1 and the loop adds nothing. For example,
                                        ' length 15 and interval 10 gives 110 to 105.
                                        Dim dDist2 As Double = oStaDist + ExtCircularArc.ArcLength2D(oArcLN) - oDisVal.Value
                                        Dim dIncrm As Double = oDisVal.Value
                                        For dDist As Double = dDist1 To dDist2 Step dIncrm
                                            ' Converts the station back to a point on the feature
                                            ' line.
                                            Dim oPoint As Point3d = oFET_Curve.GetPointAtDist(dDist)
                                            ' Snaps the point onto the feature line itself before
                                            ' inserting, so the insertion is given a location on
                                            ' the line.
                                            Dim bPoint As Point3d = oFET_Curve.GetClosestPointTo(oPoint, False)
                                            ' Each insertion is guarded separately, so one
                                            ' rejected point only produces a message and the loop
                                            ' carries on.
                                            Try
                                                oFET_Curve.InsertElevationPoint(bPoint)
                                            Catch oEx As System.Exception
                                                ' Reports the failed location with X, Y and Z
                                                ' rounded to two decimals.
                                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable to add point at (" & SupExtPoint3d.ToStringXYZ(bPoint, "0.00") & ")", True)
                                            End Try
                                        Next
                                    End Using
                                End If
                            Next nStep
                        Next oFET_ObjId
                        ' Commits all insertions for all selected lines together.
                        oTrans.Commit()
                    End Using

                    '
                Case "Crossing"
                    '
                    SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Featurelines ...")
                    '
                    Dim oFltrList As New List(Of TypedValue)
                    ' Crossing adds elevation points where each selected feature line crosses
                    ' other curves in its area.
                    oFltrList.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE"))
                    Dim oFltr As New SelectionFilter(oFltrList.ToArray)
                    '
                    Dim oValues As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(oFltr)
                    ' An empty or cancelled selection ends the command.
                    If oValues.Status <> PromptStatus.OK Then Exit Sub

                    '
                    Using oTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        ' Each feature line gets its own crossing search limited to its own
                        ' extents.
                        For Each oFET_ObjId As ObjectId In oValues.Value.GetObjectIds
                            Dim oFET_Curve As FeatureLine = oFET_ObjId.GetObject(OpenMode.ForRead)
                            '
                            Dim oWinExt As Extents3d = oFET_Curve.GeometricExtents
                            Dim oFltrList2 As New List(Of TypedValue)
                            ' The entity type filter for candidate curves comes from
                            ' SupExtCurve.CurveSelect.
                            oFltrList2.Add(New TypedValue(DxfCode.Start, SupExtCurve.CurveSelect))
                            Dim oFltr2 As New SelectionFilter(oFltrList2.ToArray)

                            '
                            Dim oCurves As PromptSelectionResult = SupExtEditor.ActEdt.SelectCrossingWindow(oWinExt.MinPoint, oWinExt.MaxPoint, oFltr2)
                            ' If the window finds no matching curves, this feature line is
                            ' skipped.
                            If oCurves.Status = PromptStatus.OK Then
                                '
                                Dim oPntList As New List(Of Point3d)
                                ' Intersections are computed against the curve from
                                ' SupExtCurve.Flattened, which Using disposes after the loop.
                                Using oLiner As Autodesk.AutoCAD.DatabaseServices.Curve = SupExtCurve.Flattened(oFET_Curve)
                                    ' Passing the plane through the origin with a Z normal makes
                                    ' IntersectWith find crossings of the two entities as
                                    ' projected onto that plane.
                                    Dim oPlane As New Plane(New Point3d(0R, 0R, 0R), Vector3d.ZAxis)
                                    ' Every curve in the window is tested; curves that do not
                                    ' cross add nothing.
                                    For Each oLineID As ObjectId In oCurves.Value.GetObjectIds
                                        Dim oPntCol As New Point3dCollection
                                        Dim oEntity As Autodesk.AutoCAD.DatabaseServices.Entity = oLineID.GetObject(OpenMode.ForRead)
                                        ' OnBothOperands keeps only crossings that lie on both
                                        ' entities as they stand, without extending either.
                                        oLiner.IntersectWith(oEntity, Intersect.OnBothOperands, oPlane, oPntCol, IntPtr.Zero, IntPtr.Zero)
                                        If oPntCol.Count > 0 Then
                                            For Each oPntObj As Object In oPntCol
                                                Dim oPoint As Point3d = oPntObj
                                                ' A point met by more than one curve is kept once.
                                                If Not oPntList.Contains(oPoint) Then oPntList.Add(oPoint)
                                            Next
                                        End If
                                    Next oLineID
                                End Using

                                '
                                If oPntList.Count > 0 Then
                                    ' These vertex and midpoint lists are computed but the loop
                                    ' below works only from the crossing points.
                                    Dim oFET_Verts As List(Of Vertex3d) = GenFigures.GetData(oFET_Curve)
                                    Dim oMidPoints As List(Of Point3d) = SupExtCurve.MidPoints(oFET_Curve)
                                    '
                                    For Each oIntPnt As Point3d In oPntList
                                        ' GetDistAtPoint is called on each crossing point before
                                        ' it is snapped to the line.
                                        Dim oCurDist As Double = oFET_Curve.GetDistAtPoint(oIntPnt)
                                        ' Snaps the projected crossing onto the feature line, so
                                        ' the inserted point is one on the line nearest the
                                        ' crossing.
                                        Dim bPoint As Point3d = oFET_Curve.GetClosestPointTo(oIntPnt, False)
                                        ' Insertion errors are reported per point and do not abort
                                        ' the transaction.
                                        Try
                                            oFET_Curve.InsertElevationPoint(bPoint)
                                        Catch oEx As System.Exception
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable to add point at (" & SupExtPoint3d.ToStringXYZ(bPoint, "0.00") & ")", True)
                                        End Try
                                    Next oIntPnt

                                End If
                            End If

                        Next oFET_ObjId
                        ' One commit covers every selected feature line.
                        oTrans.Commit()
                    End Using

                    '
                Case "Increment"
                    '
                    SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Featurelines ...")
                    '
                    Dim oFltrList As New List(Of TypedValue)
                    ' Increment adds elevation points at a regular spacing along each selected
                    ' feature line.
                    oFltrList.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE"))
                    Dim oFltr As New SelectionFilter(oFltrList.ToArray)
                    '
                    Dim oValues As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(oFltr)
                    ' An empty or cancelled selection ends the command.
                    If oValues.Status <> PromptStatus.OK Then Exit Sub

                    ' The same positive-only distance prompt as Arcs, sharing the stored "DisInt"
                    ' default.
                    Dim oDisOpt As New PromptDistanceOptions(vbCrLf & "DS> Distance Interval:")
                    With oDisOpt : .AllowZero = False : .AllowNegative = False : End With
                    oDisOpt.DefaultValue = GenRegistry.RegGetValue("C3DTools", sHKey, "DisInt", 10R)
                    '
                    Dim oDisVal As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(oDisOpt)
                    If oDisVal.Status <> PromptStatus.OK Then Exit Sub
                    ' Saved only after a successful distance prompt.
                    GenRegistry.RegPutValue("C3DTools", sHKey, "DisInt", oDisVal.Value)

                    '
                    Using oTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        ' Each selected feature line gets its own set of spaced points.
                        For Each oFET_ObjId As ObjectId In oValues.Value.GetObjectIds
                            Dim oFET_Curve As FeatureLine = oFET_ObjId.GetObject(OpenMode.ForRead)
                            Dim oFET_Verts As List(Of Vertex3d) = GenFigures.GetData(oFET_Curve)
                            '
                            Dim oMidPoints As List(Of Point3d) = SupExtCurve.MidPoints(oFET_Curve)
                            ' The candidate points come from SupExtEntity.Points for this feature
                            ' line and the chosen interval.
                            Dim oPntList As List(Of Point3d) = SupExtEntity.Points(oFET_Curve, oDisVal.Value)
                            '
                            For Each oIntPnt As Point3d In oPntList
                                ' GetDistAtPoint is called on each candidate before it is snapped
                                ' to the line.
                                Dim oCurDist As Double = oFET_Curve.GetDistAtPoint(oIntPnt)
                                ' Each candidate is snapped onto the feature line before
                                ' insertion.
                                Dim bPoint As Point3d = oFET_Curve.GetClosestPointTo(oIntPnt, False)
                                ' A failed insertion is echoed with its coordinates and the
                                ' remaining points are still tried.
                                Try
                                    oFET_Curve.InsertElevationPoint(bPoint)
                                Catch oEx As System.Exception
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable to add point at (" & SupExtPoint3d.ToStringXYZ(bPoint, "0.00") & ")", True)
                                End Try
                            Next oIntPnt
                        Next oFET_ObjId
                        ' Commits all insertions at once.
                        oTrans.Commit()
                    End Using

                    '
                Case "Offset"
                    '
                    Dim nBufferDist As Double = 0.1R

                    '
                    Dim oSrcPO As New PromptEntityOptions(vbCrLf & "DS> Source FeatureLine:")
                    ' Shown when the picked entity is not an allowed class.
                    oSrcPO.SetRejectMessage(vbLf & "DS> Selection Error !")
                    ' Only FeatureLine entities, or classes derived from it, can be picked as the
                    ' source.
                    oSrcPO.AddAllowedClass(GetType(FeatureLine), True)

                    '
                    Dim oSrcPR As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(oSrcPO)
                    ' A cancelled pick ends the command before any other prompt.
                    If oSrcPR.Status <> PromptStatus.OK Then Exit Sub

                    '
                    Dim oOfsOpt As New PromptDoubleOptions(vbCrLf & "DS> Offset Distance:")
                    ' The offset default comes from "OfsDis", 10 when unset. Unlike the interval
                    ' prompts, no sign or zero limit is set here.
                    oOfsOpt.DefaultValue = GenRegistry.RegGetValue("C3DTools", sHKey, "OfsDis", 10R)
                    '
                    Dim oOfsVal As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(oOfsOpt)
                    ' A cancelled offset prompt ends the command.
                    If oOfsVal.Status <> PromptStatus.OK Then Exit Sub
                    '
                    SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Target Featurelines ...")
                    '
                    Dim oFltrList As New List(Of TypedValue)
                    oFltrList.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE"))
                    Dim oFltr As New SelectionFilter(oFltrList.ToArray)
                    '
                    Dim oValues As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(oFltr)
                    If oValues.Status <> PromptStatus.OK Then Exit Sub
                    ' The offset is saved only after the targets are selected, so cancelling the
                    ' target selection keeps the old default.
                    GenRegistry.RegPutValue("C3DTools", sHKey, "OfsDis", oOfsVal.Value)

                    '
                    Using oTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        ' The source line stays read-only; only the targets are opened for write.
                        Dim oFET_ObjId1 As ObjectId = oSrcPR.ObjectId
                        Dim oFET_Curve1 As FeatureLine = oFET_ObjId1.GetObject(OpenMode.ForRead)
                        '
                        Dim oFET_Verts As Point3dCollection = oFET_Curve1.GetPoints(FeatureLinePointType.PIPoint)
                        ' The source's elevation points are the seeds whose positions are carried
                        ' across to the targets.
                        Dim oFET_Parms As Point3dCollection = oFET_Curve1.GetPoints(FeatureLinePointType.ElevationPoint)
                        ' oPntList starts as a copy of the source elevation points and grows with
                        ' each inserted point. It is the duplicate check for every target.
                        Dim oPntList As List(Of Point3d) = SupExtPntCollection.ToList3D(oFET_Parms)
                        '
                        For Each oFET_ObjId2 As ObjectId In oValues.Value.GetObjectIds
                            ' Targets are opened for write because points are inserted into them.
                            Dim oFET_Curve2 As FeatureLine = oFET_ObjId2.GetObject(OpenMode.ForWrite)

                            '
                            For Each oIntPnt As Point3d In oFET_Parms
                                ' For each source elevation point, finds the nearest location on
                                ' the target line.
                                Dim oCloPnt As Point3d = oFET_Curve2.GetClosestPointTo(oIntPnt, False)
                                ' Accepts only targets sitting at the offset distance within the
                                ' 0.1 buffer. For example, with an offset of 10, a separation of
                                ' 10.05 passes and 10.2 does not.
                                If GenDouble.FuzzEqual(SupExtMath.Distance(oCloPnt, oIntPnt, False), oOfsVal.Value, nBufferDist) Then
                                    ' Skips the point when something already in oPntList, a source
                                    ' point or one inserted earlier, lies within 0.1 of it. This
                                    ' stops two targets from receiving the same location.
                                    If SupExtMath.Distance(SupExtPoint3d.ClosestTo(oPntList, oCloPnt, 0R), oCloPnt, False) > nBufferDist Then
                                        ' Unlike the other add options, this insertion has no Try,
                                        ' so an exception here leaves the transaction uncommitted.
                                        oFET_Curve2.InsertElevationPoint(oCloPnt)
                                        ' Records the new point so later source points and later
                                        ' targets are checked against it.
                                        oPntList.Add(oCloPnt)
                                    End If
                                End If
                            Next oIntPnt

                        Next oFET_ObjId2
                        ' Commits the insertions on all targets.
                        oTrans.Commit()
                    End Using

                    '
                Case "Surface"
                    '
                    SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Featurelines ...")
                    '
                    Dim oFltrList As New List(Of TypedValue)
                    ' Surface adds elevation points at a fixed spacing, each taking its height
                    ' from a chosen surface.
                    oFltrList.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE"))
                    Dim oFltr As New SelectionFilter(oFltrList.ToArray)
                    '
                    Dim oValues As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(oFltr)
                    If oValues.Status <> PromptStatus.OK Then Exit Sub

                    Dim oDisOpt As New PromptDistanceOptions(vbCrLf & "DS> Distance Interval:")
                    With oDisOpt : .AllowZero = False : .AllowNegative = False : End With
                    oDisOpt.DefaultValue = GenRegistry.RegGetValue("C3DTools", sHKey, "DisInt", 10R)
                    '
                    Dim oDisVal As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(oDisOpt)
                    If oDisVal.Status <> PromptStatus.OK Then Exit Sub

                    '   Select Surface to Report on:
                    Dim oSrcPO As New PromptEntityOptions(vbLf & "DS> Select Surface: ")
                    ' Shown when the pick is neither a TIN nor a grid surface.
                    oSrcPO.SetRejectMessage(vbLf & "DS> Selection Error !")
                    ' TIN and grid surfaces, and classes derived from them, are accepted.
                    oSrcPO.AddAllowedClass(GetType(TinSurface), True)
                    oSrcPO.AddAllowedClass(GetType(GridSurface), True)

                    '
                    Dim oSrcPR As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(oSrcPO)
                    ' A cancelled surface pick ends the command before the interval is saved.
                    If oSrcPR.Status <> PromptStatus.OK Then Exit Sub
                    ' The interval is saved only once both the distance and the surface have been
                    ' given.
                    GenRegistry.RegPutValue("C3DTools", sHKey, "DisInt", oDisVal.Value)
                    '
                    Using oTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                        ' The surface is read once and shared by every selected feature line.
                        Dim oSRF_ObjId As ObjectId = oSrcPR.ObjectId
                        Dim oSRF_Curve As Autodesk.Civil.DatabaseServices.Surface = oSRF_ObjId.GetObject(OpenMode.ForRead)
                        ' Each feature line is sampled along its own length.
                        For Each oFET_ObjId As ObjectId In oValues.Value.GetObjectIds

                            ' Each feature line is first opened for read.
                            Dim oFET_Object As FeatureLine = oFET_ObjId.GetObject(OpenMode.ForRead)
                            ' Stations are measured along the curve from SupExtCurve.Flattened of
                            ' the feature line's base curve, disposed when this line is done.
                            Using oLiner As Autodesk.AutoCAD.DatabaseServices.Curve = SupExtCurve.Flattened(oFET_Object.BaseCurve)
                                ' nStep is a Double stepping by the interval, starting one
                                ' interval in and stopping at the 2D length. For example, interval
                                ' 10 and length 35 give stations 10, 20 and 30, and the start
                                ' point itself is never sampled.
                                For nStep = oDisVal.Value To SupExtCurve.Length2D(oLiner) Step oDisVal.Value
                                    ' The station point is taken on the flattened curve, not on
                                    ' the feature line.
                                    Dim oStaPoint As Point3d = oLiner.GetPointAtDist(nStep)
                                    ' Maps the station point back to the nearest location on the
                                    ' feature line.
                                    Dim oCloPoint As Point3d = oFET_Object.GetClosestPointTo(oStaPoint, False)
                                    ' Reads the surface height at that XY location.
                                    Dim dElevx As Double = oSRF_Curve.FindElevationAtXY(oCloPoint.X, oCloPoint.Y)
                                    ' Keeps X and Y from the line but replaces Z with the surface
                                    ' height.
                                    Dim oElevPoint As New Point3d(oCloPoint.X, oCloPoint.Y, dElevx)
                                    ' The inserted point is the feature-line location nearest that
                                    ' surface-height point.
                                    Dim bPoint As Point3d = oFET_Object.GetClosestPointTo(oElevPoint, False)
                                    '
                                    Try
                                        ' Each insertion is tried on its own; failures are
                                        ' reported and the sampling continues.
                                        oFET_Object.InsertElevationPoint(bPoint)
                                    Catch oEx As System.Exception
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable to add point at (" & SupExtPoint3d.ToStringXYZ(bPoint, "0.00") & ")", True)
                                    End Try
                                Next nStep
                            End Using
                        Next oFET_ObjId
                        ' Commits all surface-based insertions together.
                        oTrans.Commit()
                    End Using

                End Select

                '
            Case "Compare"
                '
                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Featurelines ...")
                '
                Dim oFltrList As New List(Of TypedValue)
                ' Compare labels, at every point of each selected feature line, how far the
                ' surface lies above or below it.
                oFltrList.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE"))
                Dim oFltr As New SelectionFilter(oFltrList.ToArray)
                '
                Dim oValues As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(oFltr)
                If oValues.Status <> PromptStatus.OK Then Exit Sub

                '
                Dim oSrcPO As New PromptEntityOptions(vbLf & "DS> Select Surface: ")
                oSrcPO.SetRejectMessage(vbLf & "DS> Selection Error !")
                oSrcPO.AddAllowedClass(GetType(TinSurface), True)
                oSrcPO.AddAllowedClass(GetType(GridSurface), True)

                '
                Dim oSrcPR As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(oSrcPO)
                ' A cancelled surface pick ends the command before anything is drawn.
                If oSrcPR.Status <> PromptStatus.OK Then Exit Sub

                '
                SupExtEditor.DrawClear(SupExtEditor.ActEdt)
                ' TextSize sets the label height and also scales the label offsets below.
                Dim dTxtSize As Double = SupExtEditor.TextSize(SupExtEditor.ActEdt)
                '
                Using oTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                    ' The chosen surface is read once for all lines.
                    Dim oSRF_ObjId As ObjectId = oSrcPR.ObjectId
                    ' Opened for read; only FindElevationAtXY is called on it.
                    Dim oSRF_Curve As Autodesk.Civil.DatabaseServices.Surface = oSRF_ObjId.GetObject(OpenMode.ForRead)
                    ' Each selected feature line is checked independently.
                    For Each oFET_ObjId As ObjectId In oValues.Value.GetObjectIds
                        ' AllPoints covers both PI vertices and elevation points.
                        Dim oFET_Parms As Point3dCollection = CType(oFET_ObjId.GetObject(OpenMode.ForWrite), FeatureLine).GetPoints(FeatureLinePointType.AllPoints)
                        '
                        For Each oPntVar As Point3d In oFET_Parms
                            ' Reads the surface height directly under the point's XY.
                            Dim dElevx As Double = oSRF_Curve.FindElevationAtXY(oPntVar.X, oPntVar.Y)
                            ' Points within 0.00000001 of the surface height get no label.
                            If Not GenDouble.FuzzEqual(dElevx, oPntVar.Z, 0.00000001R) Then
                                ' Colour 3 (green) when the surface lies above the point, 1 (red)
                                ' when it lies below.
                                Dim nColor As Integer = CInt(IIf(dElevx > oPntVar.Z, 3, 1))
                                ' The label is surface Z minus point Z to three decimals, placed 3
                                ' text heights north and 1.5 east of the point, with 45 passed as
                                ' its angle. For example, surface 102.5 and point 102.0 give
                                ' "0.500" in green.
                                SupExtEditor.DrawText(SupExtEditor.ActEdt, SupExtPoint3d.East(SupExtPoint3d.North(oPntVar, dTxtSize * 3R), dTxtSize * 1.5R), GenDouble.Subtract(dElevx, oPntVar.Z).ToString("0.000"), dTxtSize, 45R, nColor)
                            End If
                        Next oPntVar
                    Next oFET_ObjId
                    ' Nothing is written to the database in this branch; the commit only closes
                    ' the transaction.
                    oTrans.Commit()
                End Using

                '
            Case "Remove"
                '
                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Featurelines ...")
                '
                Dim oFltrList As New List(Of TypedValue)
                ' Remove deletes every elevation point from each selected feature line, keeping
                ' the PI vertices.
                oFltrList.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE"))
                Dim oFltr As New SelectionFilter(oFltrList.ToArray)
                '
                Dim oValues As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(oFltr)
                ' An empty or cancelled selection ends the command.
                If oValues.Status <> PromptStatus.OK Then Exit Sub

                '-------------------------------------------------------------------------------
                Using oTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    ' Each selected feature line is cleared in turn.
                    For Each oFET_ObjId As ObjectId In oValues.Value.GetObjectIds
                        ' Each line is opened for write because points are deleted from it.
                        Dim oFET_Curve As FeatureLine = oFET_ObjId.GetObject(OpenMode.ForWrite)
                        '
                        If oFET_Curve.ElevationPointsCount > 0 Then
                            ' The elevation points are gathered into a collection first, and
                            ' deletion then runs over that collection.
                            Dim oFET_Parms As Point3dCollection = oFET_Curve.GetPoints(FeatureLinePointType.ElevationPoint)
                            For Each oPntVar As Point3d In oFET_Parms
                                ' Each point is deleted by its location.
                                oFET_Curve.DeleteElevationPoint(oPntVar)
                            Next oPntVar
                        End If
                    Next oFET_ObjId
                    ' Commits the deletions for all selected lines.
                    oTrans.Commit()
                End Using

            End Select

            '---------------------------------------------------------------------------
        Case "eXport"
            '
            Using oFld As New SaveFileDialog
                ' Uses the same ".fef" filter as Import, so the import dialog can pick up files
                ' written here.
                With oFld
                    .Filter = "FeatureLine Export Files (*.fef)|*.fef"
                    .Title = "Designate Export File"
                End With

                ' Turns off the overwrite warning only while a debugger is attached.
                If System.Diagnostics.Debugger.IsAttached Then oFld.OverwritePrompt = False
                ' Cancelling the save dialog falls to the Else branch and leaves the command.
                If oFld.ShowDialog() = DialogResult.OK Then
                    ' Feature lines are selected after the file is chosen, so a cancelled
                    ' selection writes no file at all.
                    SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Featurelines ...")
                    Dim oFltrList As New List(Of TypedValue)
                    oFltrList.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE"))

                    Dim oFltr As New SelectionFilter(oFltrList.ToArray)
                    Dim oValues As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(oFltr)
                    ' Without a valid selection the file is never opened.
                    If oValues.Status = PromptStatus.OK Then
                        '
                        Using oStrm As New IO.StreamWriter(oFld.FileName, False, System.Text.Encoding.Default)
                            ' Header line; Import reads and discards this first line.
                            oStrm.WriteLine("1.0")
                            ' Read-only transaction used just to open the feature lines for
                            ' reading.
                            Using oTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                ' Writes one record per selected feature line, in selection order.
                                For Each oFET_ObjId As ObjectId In oValues.Value.GetObjectIds
                                    Dim oFET_Curve As FeatureLine = oFET_ObjId.GetObject(OpenMode.ForRead)

                                    ' PI vertices and elevation points are both copied into lists
                                    ' for writing.
                                    Dim oVerts As List(Of Point3d) = SupExtPntCollection.ToList3D(oFET_Curve.GetPoints(FeatureLinePointType.PIPoint))
                                    Dim oPoints As List(Of Point3d) = SupExtPntCollection.ToList3D(oFET_Curve.GetPoints(FeatureLinePointType.ElevationPoint))
                                    ' Duplicate points are purged from both lists before the
                                    ' counts are written, so each count matches the lines that
                                    ' follow.
                                    SupExtPoint3d.PurgeDups(oVerts, True)
                                    SupExtPoint3d.PurgeDups(oPoints, True)
                                    '
                                    oStrm.WriteLine(oFET_Curve.Name)
                                    ' The site name for the record comes from CivFeature.SiteName.
                                    oStrm.WriteLine(CivFeature.SiteName(oFET_Curve))
                                    oStrm.WriteLine(oFET_Curve.StyleName)
                                    oStrm.WriteLine(oFET_Curve.Description)
                                    oStrm.WriteLine(oFET_Curve.Layer)
                                    ' The colour is written as "R,G,B" from the entity's true
                                    ' colour.
                                    oStrm.WriteLine(String.Format("{0},{1},{2}", SupExtEntity.TrueColor(oFET_Curve).R, SupExtEntity.TrueColor(oFET_Curve).G, SupExtEntity.TrueColor(oFET_Curve).B))
                                    ' Written as "True"/"False", the form CBool reads back on
                                    ' import.
                                    oStrm.WriteLine(oFET_Curve.Closed.ToString)
                                    ' The vertex count precedes the vertex lines, matching the
                                    ' count-then-lines layout Import reads.
                                    oStrm.WriteLine(oVerts.Count)
                                    ' Each vertex line carries X, Y, Z and that vertex's bulge.
                                    For nVar = 0 To oVerts.Count - 1
                                        Dim oPoint As Point3d = oVerts(nVar)
                                        ' The bulge is fetched by the same list index as the
                                        ' purged vertex list.
                                        Dim nBulge As Double = oFET_Curve.GetBulge(nVar)
                                        ' Numbers are written with the invariant culture; import
                                        ' parses them under the invariant culture too.
                                        oStrm.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2},{3}", oPoint.X, oPoint.Y, oPoint.Z, nBulge))
                                    Next nVar
                                    ' The elevation-point count, followed by one "X,Y,Z" line per
                                    ' point.
                                    oStrm.WriteLine(oPoints.Count)
                                    ' Each elevation point is written on its own line.
                                    For Each oPoint As Point3d In oPoints
                                        oStrm.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}", oPoint.X, oPoint.Y, oPoint.Z))
                                    Next oPoint
                                Next oFET_ObjId
                                ' Commits the read-only transaction once every record has been
                                ' written.
                                oTrans.Commit()
                            End Using
                            ' Close is followed by the Using dispose, which flushes the written
                            ' text to the file.
                            oStrm.Close()
                        End Using
                    End If
                Else
                    ' Leaves the command when the save dialog is cancelled.
                    Exit Sub
                End If
            End Using

            '---------------------------------------------------------------------------
        End Select
    End Sub

End Module
