' Runs one of thirteen 3DFACE or LINE editing operations chosen by keyword, and remembers the last
' choice in the registry as the next default. FaceCmds first asks for the keyword and then for a
' selection. The selection is filtered to LINE for Restore and to 3DFACE for every other option.
' All edits then run inside one transaction. That transaction is committed only after the chosen
' Select Case branch returns, so a branch that throws leaves the drawing unchanged. Several
' branches also prompt for a value or sub-option and simply do nothing further if that prompt is
' cancelled.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports DotNetSupp

Partial Public Module SurCmdUtils

    ''' <summary>
    ''' Entry point for every face option; the flow is keyword prompt, then selection, then
    ''' transaction, then the branch for the keyword, then commit, and each stage is skipped if the
    ''' previous prompt did not succeed.
    ''' </summary>
    Sub FaceCmds()

        SetCommandHelp(ActEdt, "")

        ' The capital letters inside each keyword below are the letters a user can type as the
        ' short form, so a new keyword needs capitals that do not clash with the others (for
        ' example "eXplode" uses X because E is taken by "Elevation" and "edGes").
        Dim KeyOpts As New PromptKeywordOptions(vbCrLf & "DS> Option:")

        KeyOpts.Keywords.Add("Boundaries")
        KeyOpts.Keywords.Add("Direction")
        KeyOpts.Keywords.Add("edGes")
        KeyOpts.Keywords.Add("Elevation")
        KeyOpts.Keywords.Add("eXplode")
        KeyOpts.Keywords.Add("Location")
        KeyOpts.Keywords.Add("Merge")
        KeyOpts.Keywords.Add("Normals")
        KeyOpts.Keywords.Add("Offsets")
        KeyOpts.Keywords.Add("Point")
        KeyOpts.Keywords.Add("Restore")
        KeyOpts.Keywords.Add("Stats")
        KeyOpts.Keywords.Add("subdiVide")

        KeyOpts.Keywords.Default = RegGetValue("C3DTools", "SurFacCmd", "PrcOpt", "Stats")

        Dim KeyRes As PromptResult = ActEdt.GetKeywords(KeyOpts)

        ' A default accepted with Enter can come back as OK and a typed keyword as Keyword, so
        ' both statuses are treated as a valid choice; any other status ends the command without a
        ' selection prompt.
        If KeyRes.Status = PromptStatus.OK _
          Or KeyRes.Status = PromptStatus.Keyword Then

            ' The choice is stored before the selection is made, so it is remembered even if the
            ' user then cancels the selection.
            RegPutValue("C3DTools", "SurFacCmd", "PrcOpt", KeyRes.StringResult)

            'Set filter depending on the command
            Const [CType] As Integer = 0
            ' A one-entry filter on DXF group code 0 (the entity type name) restricts the
            ' selection to a single entity type.
            Dim TypeArray(0) As TypedValue
            ' Restore is the only option that works on lines and rebuilds faces from them; every
            ' other option starts from existing 3DFACE entities.
            Dim EntitySelected = IIf(KeyRes.StringResult.ToUpper = "RESTORE", "LINE", "3DFACE")
            TypeArray.SetValue(New TypedValue([CType], EntitySelected), 0)
            Dim TypeFilter As New SelectionFilter(TypeArray)

            Dim PrcSet As PromptSelectionResult
            ' The user picks the objects here; the Edges option later ignores this selection and
            ' scans the whole drawing instead.
            PrcSet = ActEdt.GetSelection(TypeFilter)

            If PrcSet.Status = PromptStatus.OK Then

                ' The ids are copied into a List so the branches can use Contains, Count and pass
                ' the list on to ObjectErase.
                Dim ObjIDs As New List(Of ObjectId)(PrcSet.Value.GetObjectIds())

                Using PrcTrn As Transaction =
                ActDbs.TransactionManager.StartTransaction

                    '##CODE## Prepare for 3dFaces to be placed in the Model Space
                    Dim PrcBlt As BlockTable
                    ' Every later GetObject, AppendEntity and AddNewlyCreatedDBObject call relies
                    ' on this transaction being the top one, and nothing is saved until the Commit
                    ' at the end.
                    PrcBlt = PrcTrn.GetObject(ActDbs.BlockTableId, OpenMode.ForWrite)

                    Dim PrcBtr As BlockTableRecord
                    PrcBtr = PrcTrn.GetObject(PrcBlt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    '##CODE## Perform command depending on the KeyRes.StringResult
                    Select Case KeyRes.StringResult.ToUpper

                        'Create regions and explode them to polylines
                        Case "BOUNDARIES"

                            ' The start time is kept so the elapsed seconds can be reported when
                            ' the union is done.
                            Dim DT As Date = Now
                            EchoString(ActEdt, "DS> Dissolving Faces, Forming Polylines ... ")
                            ' DoEvents lets the editor show the progress message before the long
                            ' region work blocks the UI.
                            GenSystem.DoEvents()

                            ' Holds the temporary outline polylines; they are never added to the
                            ' database and are disposed after the regions are built.
                            Dim AllObjs As New DBObjectCollection

                            'Add all form data together
                            '
                            Dim ObjID As ObjectId
                            For Each ObjID In ObjIDs

                                Dim PrcFace As Face
                                PrcFace = ObjID.GetObject(OpenMode.ForRead)

                                Dim FaceP3Ds As List(Of Point3d)
                                ' The face corners are reduced to distinct points, so a triangle
                                ' stored as four vertices with one repeated becomes a three-vertex
                                ' outline.
                                FaceP3Ds = SupExtFace.UniquePoints(PrcFace)

                                Dim PrcPoly As Polyline
                                PrcPoly = New Polyline(FaceP3Ds.Count)

                                For I As Integer = 0 To FaceP3Ds.Count - 1
                                    ' Only X and Y are kept, because regions are planar; the
                                    ' elevations of the faces are lost in the boundary output.
                                    PrcPoly.AddVertexAt(I, SupExtPoint3d.To2D(FaceP3Ds(I)), 0.0, 0.0, 0.0)
                                Next
                                ' Closing the polyline is needed for Region.CreateFromCurves to
                                ' treat it as a closed loop.
                                PrcPoly.Closed = True

                                ' Outlines with no area, such as faces whose points are collinear
                                ' in plan, are skipped because they cannot form a region.
                                If PrcPoly.Area > 0.0 Then
                                    AllObjs.Add(PrcPoly)
                                End If

                            Next

                            ' The union step is only attempted when at least one face produced a
                            ' usable outline.
                            If AllObjs.Count > 0 Then
                            Dim Regions As DBObjectCollection
                            ' Each closed outline becomes its own region, so the collection
                            ' normally holds one region per kept face.
                            Regions = Region.CreateFromCurves(AllObjs)

                            Using RS As Region = Regions(0)
                                For I As Integer = 1 To Regions.Count - 1
                                    ' Every other region is united into the first one; for three
                                    ' adjacent faces the result is one region covering all three,
                                    ' with shared edges dissolved.
                                    RS.BooleanOperation(BooleanOperationType.BoolUnite, Regions(I))
                                    ' After the union the consumed region is no longer needed, so
                                    ' its unmanaged object is released at once instead of waiting
                                    ' for collection.
                                    Regions(I).Dispose()
                                Next

                                ' The united region is converted into polylines; a selection made
                                ' of disjoint patches gives one set of polylines per patch, and
                                ' holes give extra loops.
                                Dim Polys As DBObjectCollection = RS.ToPolylines

                                Dim PO As DBObject
                                For Each PO In Polys
                                    ' Only these converted polylines are written to the drawing,
                                    ' so the source faces stay in place unchanged.
                                    ActSpc.AppendEntity(PO)
                                    PrcTrn.AddNewlyCreatedDBObject(PO, True)
                                Next

                            End Using
                            End If

                            ' The temporary outlines were never handed to the transaction, so they
                            ' must be disposed here explicitly.
                            For Each PO As DBObject In AllObjs
                                PO.Dispose()
                            Next

                            ' Repeats the progress text with the elapsed time appended, for
                            ' example "0.1250 Seconds", formatted to four decimals.
                            EchoString(ActEdt, "DS> Dissolving Faces, Forming Polylines ... " & Now.Subtract(DT).TotalSeconds.ToString("0.0000 Seconds"), True)
                            GenSystem.DoEvents()

                        Case "DIRECTION"

                            'STEP 1:
                            '
                            Dim DirOpts As New PromptKeywordOptions(vbCrLf & "DS> Set Direction ")

                            ' The two keywords can be typed as W and C, following the capitals in
                            ' their names.
                            DirOpts.Keywords.Add("clockWise")
                            DirOpts.Keywords.Add("Counterclockwise")

                            ' Counterclockwise is the default, so pressing Enter orders every
                            ' selected face counterclockwise.
                            DirOpts.Keywords.Default = "Counterclockwise"

                            Dim DirRes As PromptResult = ActEdt.GetKeywords(DirOpts)

                            If DirRes.Status = PromptStatus.OK _
                            Or DirRes.Status = PromptStatus.Keyword Then

                                'STEP 2:
                                '
                                Dim FaceClkWise As Boolean =
                                IIf(DirRes.StringResult = "clockWise", True, False)


                                'STEP 3:
                                'Set them all as we wish
                                '
                                Dim ObjID As ObjectId
                                ' FaceClkWise is True only for the exact keyword "clockWise",
                                ' which is the text GetKeywords returns for that choice; any other
                                ' accepted result means counterclockwise.
                                For Each ObjID In ObjIDs

                                    Dim PrcFace As Face
                                    PrcFace = ObjID.GetObject(OpenMode.ForRead)

                                    ' Only faces whose current winding differs from the requested
                                    ' one are changed, so running the option twice gives the same
                                    ' result as running it once.
                                    If Not SupExtFace.IsClockwise(PrcFace) = FaceClkWise Then
                                        ' The face was opened for read; it is upgraded to write
                                        ' only when it really needs reversing, which avoids
                                        ' write-opening faces that are already correct.
                                        PrcFace.UpgradeOpen()
                                        SupExtFace.Reverse(PrcFace)
                                    End If
                                Next

                            End If


                        Case "EDGES"

                            Dim SeleOpts As New PromptKeywordOptions(vbCrLf & "DS> SubOption:")

                            ' These three sub-options work on every 3DFACE in the drawing through
                            ' SelectAll, not on the faces the user selected earlier.
                            SeleOpts.Keywords.Add("Display")
                            SeleOpts.Keywords.Add("oN")
                            SeleOpts.Keywords.Add("Off")

                            ' Display is the default because it only draws temporary vectors and
                            ' does not change the drawing.
                            SeleOpts.Keywords.Default = "Display"

                            Dim SeleRes As PromptResult =
                            ActEdt.GetKeywords(SeleOpts)

                            If SeleRes.Status = PromptStatus.OK _
                              Or SeleRes.Status = PromptStatus.Keyword Then

                                ' The sub-option text is upper-cased so the Case labels can be
                                ' written in capitals regardless of the keyword's mixed case.
                                Select Case SeleRes.StringResult.ToUpper

                                    Case "DISPLAY"

                                        '##CODE## Display The Face Edges
                                        '
                                        EchoString(ActEdt, "DS> Displaying All Faces ... ")

                                        Dim TPS(0) As TypedValue
                                        TPS.SetValue(New TypedValue(DxfCode.Start, "3DFACE"), 0)
                                        Dim ToF As SelectionFilter = New SelectionFilter(TPS)

                                        ' SelectAll with the 3DFACE filter fetches every face in
                                        ' the current space without prompting; if none exist, the
                                        ' status is not OK and nothing is drawn.
                                        PrcSet = ActEdt.SelectAll(ToF)

                                        'Verify
                                        '
                                        If PrcSet.Status = PromptStatus.OK Then

                                            ' Each face is opened through the command transaction
                                            ' and only read, since drawing its outline changes
                                            ' nothing.
                                            For Each PsOD As ObjectId In PrcSet.Value.GetObjectIds
                                                Dim PrcFace As Face = PrcTrn.GetObject(PsOD, OpenMode.ForRead)
                                                ' Four vectors join vertices 0-1, 1-2, 2-3 and 3-0
                                                ' in color 7, showing every edge including hidden
                                                ' ones; these are temporary graphics that are not
                                                ' saved and disappear on the next regen.
                                                ActEdt.DrawVector(PrcFace.GetVertexAt(0), PrcFace.GetVertexAt(1), 7, False)
                                                ActEdt.DrawVector(PrcFace.GetVertexAt(1), PrcFace.GetVertexAt(2), 7, False)
                                                ActEdt.DrawVector(PrcFace.GetVertexAt(2), PrcFace.GetVertexAt(3), 7, False)
                                                ActEdt.DrawVector(PrcFace.GetVertexAt(3), PrcFace.GetVertexAt(0), 7, False)
                                            Next

                                        End If

                                        EchoString(ActEdt, "DS> Displaying All Faces ... Done.", True)

                                    Case "ON"

                                        '##CODE## Turn-On The Face Specific Edges
                                        '
                                        EchoString(ActEdt, "DS> Turning On All Face Edges ... ")

                                        Dim TPS(0) As TypedValue
                                        TPS.SetValue(New TypedValue(DxfCode.Start, "3DFACE"), 0)
                                        Dim ToF As SelectionFilter = New SelectionFilter(TPS)

                                        PrcSet = ActEdt.SelectAll(ToF)

                                        'Verify
                                        '
                                        If PrcSet.Status = PromptStatus.OK Then

                                            For Each PsOD As ObjectId In PrcSet.Value.GetObjectIds
                                                ' Each face must be opened for write here because
                                                ' its edge visibility flags are changed.
                                                Dim PrcFace As Face = PrcTrn.GetObject(PsOD, OpenMode.ForWrite)
                                                ' All four edge indices 0 to 3 are set, so a
                                                ' triangle stored with a repeated vertex also gets
                                                ' its zero-length edge marked visible.
                                                For EdgePos As Short = 0 To 3
                                                    PrcFace.MakeEdgeVisibleAt(EdgePos)
                                                Next

                                            Next

                                        End If

                                        EchoString(ActEdt, "DS> Turning On All Face Edges ... Done.", True)

                                    Case "OFF"

                                        '##CODE## Turn-Off The Face Specific Edges
                                        '
                                        EchoString(ActEdt, "DS> Turning Off All Face Edges ... ")

                                        Dim TPS(0) As TypedValue
                                        TPS.SetValue(New TypedValue(DxfCode.Start, "3DFACE"), 0)
                                        Dim ToF As SelectionFilter = New SelectionFilter(TPS)

                                        ' The same whole-drawing scan as Display and On; with no
                                        ' faces in the drawing this sub-option finishes without
                                        ' changes.
                                        PrcSet = ActEdt.SelectAll(ToF)

                                        'Verify
                                        '
                                        If PrcSet.Status = PromptStatus.OK Then

                                            For Each PsOD As ObjectId In PrcSet.Value.GetObjectIds
                                                Dim PrcFace As Face = PrcTrn.GetObject(PsOD, OpenMode.ForWrite)
                                                For EdgePos As Short = 0 To 3
                                                    ' Making all four edges invisible hides the face
                                                    ' outline in normal display, and Display above can
                                                    ' still show it.
                                                    PrcFace.MakeEdgeInvisibleAt(EdgePos)
                                                Next

                                            Next

                                        End If

                                        EchoString(ActEdt, "DS> Turning Off All Face Edges ... Done.", True)

                                End Select

                            End If

                        Case "ELEVATION"

                            Dim SeleOpts As New PromptKeywordOptions(vbCrLf & "DS> SubOption:")

                            ' Flatten sets faces to one absolute elevation, while Elevate moves
                            ' them up or down by a relative amount.
                            SeleOpts.Keywords.Add("Flatten")
                            SeleOpts.Keywords.Add("Elevate")

                            SeleOpts.Keywords.Default = "Flatten"

                            Dim SeleRes As PromptResult =
                            ActEdt.GetKeywords(SeleOpts)

                            If SeleRes.Status = PromptStatus.OK _
                              Or SeleRes.Status = PromptStatus.Keyword Then

                                Dim TS As String = ""

                                ' The prompt text changes with the sub-option so the user knows
                                ' whether the number is an absolute Z value or a vertical shift.
                                If SeleRes.StringResult = "Flatten" Then
                                    TS = "DS> Flatten Elevation:"
                                Else
                                    TS = "DS> Vertical Difference:"
                                End If

                                Dim ZDif As New PromptDoubleOptions(vbCrLf & TS)
                                ' The default value of 0.0 means Enter flattens to zero, or for
                                ' Elevate leads to no change because of the test below.
                                ZDif.DefaultValue = 0.0

                                Dim ZResult As PromptDoubleResult = ActEdt.GetDouble(ZDif)

                                ' Cancelling the number prompt leaves every face untouched.
                                If ZResult.Status = PromptStatus.OK Then


                                    If SeleRes.StringResult = "Flatten" Then

                                        For Each PsOD As ObjectId In ObjIDs

                                            Dim Face As Face

                                            ' Each selected face is opened for write through the
                                            ' top transaction that was started above.
                                            Face = PsOD.GetObject(OpenMode.ForWrite)

                                            ' The entered value is passed as the target elevation
                                            ' for every vertex of the face.
                                            SupExtFace.Flatten(Face, ZResult.Value)

                                        Next

                                    Else

                                        ' A zero shift is skipped so faces are not opened for
                                        ' write when nothing would move.
                                        If Not ZResult.Value.Equals(0.0) Then

                                            ' The displacement has only a Z component, so plan
                                            ' positions stay fixed; entering -2.5 lowers every
                                            ' selected face by 2.5.
                                            Dim Deltas As New Vector3d(0, 0, ZResult.Value)

                                            For Each PsOD As ObjectId In ObjIDs

                                                Dim Face As Face

                                                Face = PsOD.GetObject(OpenMode.ForWrite)

                                                Face.TransformBy(Matrix3d.Displacement(Deltas))

                                            Next

                                        End If

                                    End If

                                End If

                            End If

                        Case "EXPLODE"

                            'Start by getting the entities
                            '
                            Dim Lines As New List(Of Segment)

                            ' Edges are gathered from all faces first, so an edge shared by two
                            ' neighbouring faces turns into a single line.
                            For Each ObjID In ObjIDs

                                Dim PrcFace As Face
                                PrcFace = ObjID.GetObject(OpenMode.ForWrite)

                                ' The four edges are built by pairing vertex VN with the next
                                ' vertex, and with vertex 0 after vertex 3.
                                For VN As Integer = 0 To 3

                                    Dim V1 As Integer = VN
                                    ' V2 wraps from 3 back to 0, giving the pairs 0-1, 1-2, 2-3
                                    ' and 3-0.
                                    Dim V2 As Integer = IIf(VN < 3, VN + 1, 0)

                                    Dim NL As New Segment(PrcFace.GetVertexAt(V1), _
                                                          PrcFace.GetVertexAt(V2))

                                    ' Edges with no plan length are dropped; in a triangle stored
                                    ' with vertices 2 and 3 equal, the 2-3 edge is removed this
                                    ' way.
                                    If NL.Length2D > 0.0 Then
                                        ' A new segment is added only if the list has no entry
                                        ' with these begin and end points, which prevents
                                        ' duplicate lines where faces meet.
                                        If Not SegmentList.Contains(Lines, NL.BegPnt, NL.EndPnt) Then
                                            Lines.Add(NL)
                                        End If
                                    End If

                                Next

                            Next

                            For Each NL As Segment In Lines

                                '##CODE## Create new line entity
                                Dim LIN As New Line(NL.BegPnt, NL.EndPnt)
                                ' Each kept edge becomes a new Line in the current space, keeping
                                ' its 3D endpoints.
                                ActSpc.AppendEntity(LIN)
                                PrcTrn.AddNewlyCreatedDBObject(LIN, True)

                            Next

                            'The original Face array must be deleted
                            '
                            ObjectErase(ActDbs, ObjIDs)

                        Case "LOCATION"

                            Dim KeyReady As Boolean = False

                            ' The point prompt repeats, so the user can drop several interpolated
                            ' points in one run.
                            While KeyReady = False

                                Dim LocPnt As New PromptPointOptions(vbCrLf & "DS> Pick Point:")

                                Dim LocRes As PromptPointResult =
                                    ActEdt.GetPoint(LocPnt)

                                ' Any status other than OK, such as Esc or Enter, ends the loop
                                ' through the Else branch below.
                                If LocRes.Status = PromptStatus.OK Then

                                    '
                                    'Loop Thru All Faces Look For Location
                                    'If Found Then Create Tin and Interpolate Point

                                    For Each ObjID In ObjIDs

                                        'Define the face
                                        Dim PrcFace As Face =
                                            ObjID.GetObject(OpenMode.ForWrite)

                                        'Get As Polygone
                                        Dim FaceP3Ds As List(Of Point3d) =
                                            SupExtFace.UniquePoints(PrcFace)

                                        ' Faces are tested in selection order, and the first face
                                        ' whose outline encloses the picked point is used.
                                        If SupExtPoint3d.Encloses(FaceP3Ds, LocRes.Value) Then

                                            ' A 4-corner face is sampled on whichever of its two
                                            ' triangles (0 1 2 or 0 2 3) holds the point.
                                            Dim Tin As New Triangle(FaceP3Ds(0), FaceP3Ds(1), FaceP3Ds(2))
                                            If FaceP3Ds.Count = 4 AndAlso Not Tin.Encloses(LocRes.Value) Then Tin = New Triangle(FaceP3Ds(0), FaceP3Ds(2), FaceP3Ds(3))

                                            '##CODE## Get the Elevation and Set Point
                                            Dim Z As Double = Tin.ElevationAt(LocRes.Value)
                                            ' Double.MinValue is the value that marks "no
                                            ' elevation"; when it is returned, no point is created
                                            ' for this pick.
                                            If Not Z = Double.MinValue Then

                                                '##CODE## Add It
                                                Dim SPs As New List(Of SurveyPoint)
                                                ' The point is placed at the picked X,Y with the
                                                ' interpolated Z, and Northing takes Y and Easting
                                                ' takes X.
                                                Dim SP As New SurveyPoint
                                                SP.Point = "<Auto>"
                                                SP.Northing = LocRes.Value.Y
                                                SP.Easting = LocRes.Value.X
                                                SP.Elevation = Z
                                                SPs.Add(SP)
                                                ' The returned list holds the ids of the points
                                                ' actually created, so comparing its length with the
                                                ' request detects a failure.
                                                Dim AddedSPs As List(Of ObjectId) = Points.Add(SPs, True, "")
                                                If AddedSPs.Count < SPs.Count Then
                                                    EchoString(ActEdt, "DS> Error Creating Point !!!", True)
                                                End If

                                            End If

                                            Tin = Nothing
                                            ' The search stops at the first enclosing face, so
                                            ' overlapping faces never produce two points for one
                                            ' pick.
                                            Exit For

                                        End If

                                    Next

                                Else

                                    ' Leaving the loop here means a cancelled or empty point
                                    ' prompt finishes the Location option normally.
                                    KeyReady = True

                                End If

                            End While

                        Case "MERGE"

                            'Make sure that there are more than one face
                            '
                            If ObjIDs.Count > 1 Then

                                ' Removed collects faces absorbed into a neighbour; they are
                                ' erased only after the loop so the ids stay valid while looping.
                                Dim Removed As New List(Of ObjectId)
                                ' Selected marks faces that already became quadrilaterals, so each
                                ' face takes part in at most one merge.
                                Dim Selected As New List(Of ObjectId)

                                For Each ObjID In ObjIDs

                                    ' A face is skipped if it has already merged in either role,
                                    ' as the keeper or as the absorbed partner.
                                    If Not Removed.Contains(ObjID) Then
                                        If Not Selected.Contains(ObjID) Then

                                            Dim PrcFace As Face =
                                                ObjID.GetObject(OpenMode.ForWrite)

                                            Dim FaceP3Ds As List(Of Point3d) =
                                                SupExtFace.UniquePoints(PrcFace)

                                            '******-. look for other face and attempt to merge

                                            If FaceP3Ds.Count = 3 Then

                                                '######## LOOK FOR OTHERS #########
                                                '
                                                For Each NxtObjID In ObjIDs
                                                    ' The inner loop looks for a partner face that is
                                                    ' neither the current face nor already used.
                                                    If Not NxtObjID.Equals(ObjID) Then
                                                        If Not Removed.Contains(NxtObjID) Then

                                                            If Not Selected.Contains(NxtObjID) Then

                                                                'Get second face
                                                                Dim TriFace2 As Face =
                                                                NxtObjID.GetObject(OpenMode.ForWrite)

                                                                'GetPoints
                                                                Dim TriFace2P3Ds As List(Of Point3d) =
                                                                    SupExtFace.UniquePoints(TriFace2)

                                                                ' Only pairs of triangles are merged; a face that
                                                                ' already has four distinct corners is never a
                                                                ' partner.
                                                                If TriFace2P3Ds.Count = 3 Then


                                                                    'This part is usually more processing
                                                                    'Check is the two faces have the same area
                                                                    'quick check for the face to have two points in common
                                                                    '
                                                                    Dim cP3Ds As List(Of Point3d) = SupExtPoint3d.Contains(FaceP3Ds, TriFace2P3Ds)
                                                                    ' The faces must share exactly two points, meaning
                                                                    ' one common edge.
                                                                    If cP3Ds.Count = 2 Then

                                                                        ' A is the combined plan area of the two triangles,
                                                                        ' which the merged quadrilateral must match.
                                                                        Dim A As Double =
                                                                        Math.Abs(SupExtPoint3d.Area(FaceP3Ds)) +
                                                              Math.Abs(SupExtPoint3d.Area(TriFace2P3Ds))

                                                                        ' Removing the two shared points leaves only the
                                                                        ' partner's third point, the apex to be added to the
                                                                        ' first triangle.
                                                                        TriFace2P3Ds.Remove(cP3Ds(0))
                                                                        TriFace2P3Ds.Remove(cP3Ds(1))


                                                                        'Now find other face area higher or equal to A
                                                                        For VPos As Integer = 1 To 3
                                                                            Dim nFaceP3Ds As New List(Of Point3d)
                                                                            nFaceP3Ds = New List(Of Point3d)(FaceP3Ds.ToArray())
                                                                            ' The apex is tried at positions 1, 2 and 3. For
                                                                            ' triangles (0,0),(1,0),(0,1) and (1,0),(1,1),(0,1),
                                                                            ' A is 1.0, and only inserting (1,1) at position 2
                                                                            ' gives the square (0,0),(1,0),(1,1),(0,1); the
                                                                            ' other positions give crossed outlines.
                                                                            nFaceP3Ds.Insert(VPos, TriFace2P3Ds(0))
                                                                            Dim A2 As Double =
                                                                            Math.Abs(SupExtPoint3d.Area(nFaceP3Ds))
                                                                            ' Areas are compared with a tolerance of 0.0001 so
                                                                            ' rounding in the area sums does not reject a valid
                                                                            ' merge.
                                                                            If GenDouble.FuzzEqual(A2, A, 0.0001) Then
                                                                                'Set Points
                                                                                '
                                                                                SupExtTransform.SetPoints(PrcFace.ObjectId, nFaceP3Ds, 1.0)
                                                                                ' Color index 1 marks the merged quadrilateral so it
                                                                                ' stands out from the unmerged faces.
                                                                                PrcFace.ColorIndex = 1
                                                                                ' The merged face and its partner are recorded
                                                                                ' together, so neither can be picked again by later
                                                                                ' iterations of the loops.
                                                                                Selected.Add(ObjID)
                                                                                Removed.Add(NxtObjID)
                                                                            End If
                                                                        Next
                                                                        ' Once the current face has merged, it stops looking
                                                                        ' for further partners.
                                                                        If Selected.Contains(ObjID) Then Exit For

                                                                    End If

                                                                End If

                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If

                                        End If
                                    End If
                                Next

                                ' All absorbed partner faces are erased together after the pairing
                                ' loops have finished.
                                ObjectErase(ActDbs, Removed)

                            Else
                                ' A single face cannot be merged, so the user is told instead of
                                ' the command silently doing nothing.
                                EchoString(ActEdt, "DS> Merge requires two or more selected faces !!!", True)
                            End If


                        Case "NORMALS"
                            ' The scale multiplies the face normal, so it sets the drawn line
                            ' length relative to the normal vector, and a negative value points
                            ' the line the other way.
                            Dim FacVec As New PromptDoubleOptions(vbCrLf & "DS> Vector Scale:")
                            FacVec.DefaultValue = 1.0

                            Dim FacRes As PromptDoubleResult = ActEdt.GetDouble(FacVec)

                            If FacRes.Status = PromptStatus.OK Then

                                ' Faces that fail the triangle test below are passed over without
                                ' a message.
                                For Each ObjID In ObjIDs

                                    Dim PrcFace As Face =
                                        ObjID.GetObject(OpenMode.ForRead)

                                    'Allow only triangles for the moment
                                    If SupExtFace.IsTriangle(PrcFace) Then

                                        ' The Using block only disposes the managed wrapper; the
                                        ' line itself is kept because it was added to the
                                        ' transaction.
                                        Using NVEC As New Line

                                            NVEC.SetDatabaseDefaults()
                                            Dim NV As Vector3d =
                                                SupExtFace.Normal(PrcFace)
                                            NV = NV.MultiplyBy(FacRes.Value)
                                            ' The line starts at the face centroid and ends at the
                                            ' centroid plus the scaled normal.
                                            NVEC.StartPoint = SupExtFace.Centroid(PrcFace)
                                            NVEC.EndPoint = NVEC.StartPoint.Add(NV)
                                            ActSpc.AppendEntity(NVEC)
                                            PrcTrn.AddNewlyCreatedDBObject(NVEC, True)

                                        End Using
                                    End If
                                Next
                            End If
                        Case "OFFSETS"

                            ' The distance moves each copy along the face normal, so a negative
                            ' value offsets the copy to the opposite side.
                            Dim FacOfs As New PromptDoubleOptions(vbCrLf & "DS> Offset Distance:")
                            FacOfs.DefaultValue = 1.0

                            Dim FacRes As PromptDoubleResult = ActEdt.GetDouble(FacOfs)

                            If FacRes.Status = PromptStatus.OK Then

                                For Each ObjID In ObjIDs

                                    Dim PrcFace As Face = ObjID.GetObject(OpenMode.ForRead)

                                    'Allow only triangles for the moment
                                    If SupExtFace.IsTriangle(PrcFace) Then

                                        ' The copy is a new entity while the source face stays as
                                        ' it is.
                                        Using NFACE As Face = PrcFace.Clone

                                            ' The copy is moved to the current layer instead of
                                            ' keeping the source face's layer.
                                            NFACE.LayerId = ActDbs.Clayer
                                            ' Color index 256 is ByLayer, so the copy takes the
                                            ' color of the current layer.
                                            NFACE.ColorIndex = 256

                                            Dim NV As Vector3d =
                                                SupExtFace.Normal(PrcFace)
                                            NV = NV.MultiplyBy(FacRes.Value)
                                            ' The normal is scaled by the offset distance and
                                            ' applied as a pure displacement, so the copy keeps
                                            ' the shape and orientation of the source face.
                                            NFACE.TransformBy(Matrix3d.Displacement(NV))

                                            ActSpc.AppendEntity(NFACE)
                                            PrcTrn.AddNewlyCreatedDBObject(NFACE, True)

                                        End Using

                                    End If
                                Next
                            End If

                        Case "POINT"

                            '##CODE## Move each vertex to point location
                            '

                            Dim PntOpt As New PromptPointOptions(vbCrLf & "DS> New Point:")
                            ' The picked point becomes the target to which nearby vertices snap.
                            Dim AxsVal As PromptPointResult = ActEdt.GetPoint(PntOpt)

                            If AxsVal.Status = PromptStatus.OK Then

                                ' The capture radius is asked for with the picked point as base;
                                ' zero or a cancelled prompt leaves the faces unchanged through
                                ' the test below.
                                Dim Radius As Double = GetRadius(ActEdt, AxsVal.Value)

                                If Radius > 0.0 Then

                                    For Each ObjID As ObjectId In ObjIDs

                                        Dim PrcFace As Face
                                        PrcFace = ObjID.GetObject(OpenMode.ForWrite)

                                        For I As Integer = 0 To 3

                                            ' All four stored vertices are checked, including a
                                            ' repeated fourth vertex of a triangle face.
                                            Dim P3D As Point3d = PrcFace.GetVertexAt(I)
                                            ' Every vertex within the radius moves; with radius
                                            ' 0.5, a vertex 0.3 from the point snaps onto it,
                                            ' while one 0.6 away stays put.
                                            If SupExtMath.Distance(P3D, AxsVal.Value, False) <= Radius Then
                                                ' Snapping several vertices of the same face onto
                                                ' the point can collapse that face into fewer
                                                ' distinct corners.
                                                PrcFace.SetVertexAt(I, AxsVal.Value)
                                            End If

                                        Next

                                    Next

                                End If

                            End If

                        ' Restore turns a network of lines back into faces: it finds closed plan
                        ' loops among the lines and gives each loop the elevations of the original
                        ' line endpoints.
                        Case "RESTORE"

                            'To store number faces restores
                            '
                            Dim FCC As Integer = 0

                            '##CODE## Create a list of segments from the lines
                            '
                            Dim Segments As New List(Of Segment)

                            'Create a list of Points
                            '
                            Dim Points As New List(Of Point3d)

                            ' The selection filter for this option allowed only LINE entities, so
                            ' the cast to Line is applied to each selected id.
                            For Each ObjID In ObjIDs

                                Dim Line3d = CType(ObjID.GetObject(OpenMode.ForRead), Line)

                                ' Each endpoint is added to a shared point list; these 3D points
                                ' later give the rebuilt faces their elevations.
                                SupExtPoint3d.CheckAdd(Points, Line3d.StartPoint)
                                SupExtPoint3d.CheckAdd(Points, Line3d.EndPoint)

                                'Add this segment to list of segments
                                Dim NewL As New Segment(Line3d.StartPoint, Line3d.EndPoint)

                                'Add it

                                If NewL.Length2D > 0.0 Then
                                    ' Lines with no plan length and repeated segments are dropped,
                                    ' so duplicate lines do not form degenerate regions.
                                    If Not SegmentList.Contains(Segments, NewL.BegPnt, NewL.EndPnt) Then
                                        Segments.Add(NewL)
                                    End If
                                End If

                            Next

                            'Create the Collection
                            '
                            Dim RLC As New DBObjectCollection
                            ' Every segment is copied as a flat line at Z 0, because regions need
                            ' coplanar curves.
                            For Each EQ As Segment In Segments
                                Dim P1 As New Point3d(EQ.BegPnt.X, EQ.BegPnt.Y, 0.0)
                                Dim P2 As New Point3d(EQ.EndPnt.X, EQ.EndPnt.Y, 0.0)
                                RLC.Add(New Line(P1, P2))
                            Next

                            'Check the line collection
                            '
                            Try

                                'Find It All Regions
                                Dim Regions As DBObjectCollection = Region.CreateFromCurves(RLC)
                                ' Each region found is one closed loop of the flattened lines.
                                For Each R As Region In Regions

                                    If Not R Is Nothing Then

                                        Dim AllPrims As DBObjectCollection = R.ToPolylines

                                        ' Only regions that convert into exactly one polyline are
                                        ' used, which skips any region that converts into more
                                        ' than one polyline.
                                        If AllPrims.Count = 1 Then

                                            Using PLF As Polyline = AllPrims.Item(0)

                                                ' Only loops with three or four vertices become
                                                ' faces; larger loops are left without a face.
                                                If DotNetSupp.GenInteger.Between(PLF.NumberOfVertices, 3, 4) Then

                                                    'Create New Face
                                                    '
                                                    Dim VP3Ds As New List(Of Point3d)

                                                    'Get Points
                                                    '
                                                    For Y As Integer = 0 To PLF.NumberOfVertices - 1
                                                        ' Each polyline vertex is matched back to a stored
                                                        ' 3D point to recover its elevation.
                                                        Dim P2D As Point2d = PLF.GetPoint2dAt(Y)
                                                        For VP As Integer = 0 To Points.Count - 1
                                                            ' X and Y are compared after rounding to 4 decimals,
                                                            ' so 10.00004 matches a stored 10.0 even after small
                                                            ' conversion drift.
                                                            If DotNetSupp.GenDouble.RoundTo(Points.Item(VP).X, 4) = DotNetSupp.GenDouble.RoundTo(P2D.X, 4) Then
                                                                If DotNetSupp.GenDouble.RoundTo(Points.Item(VP).Y, 4) = DotNetSupp.GenDouble.RoundTo(P2D.Y, 4) Then
                                                                    'Get It
                                                                    VP3Ds.Add(Points.Item(VP))
                                                                    ' The first matching stored point is taken, so if
                                                                    ' two stored points share a plan position, the
                                                                    ' earlier one supplies the elevation.
                                                                    Exit For
                                                                End If
                                                            End If
                                                        Next
                                                    Next

                                                    ' A triangle is padded by repeating its first point,
                                                    ' because a face always takes four vertices.
                                                    If VP3Ds.Count = 3 Then
                                                        VP3Ds.Add(VP3Ds(0))
                                                    End If

                                                    'Add the face
                                                    '
                                                    If VP3Ds.Count = 4 Then
                                                        ' New faces get the drawing's current defaults and
                                                        ' are added to the current space.
                                                        Dim NewFace As New Face
                                                        NewFace.SetDatabaseDefaults()
                                                        For VP As Integer = 0 To 3
                                                            NewFace.SetVertexAt(VP, VP3Ds.Item(VP))
                                                        Next
                                                        ActSpc.AppendEntity(NewFace)
                                                        PrcTrn.AddNewlyCreatedDBObject(NewFace, True)
                                                        ' FCC counts only faces actually created, for the
                                                        ' summary message.
                                                        FCC = FCC + 1
                                                    End If

                                                End If

                                            End Using
                                        End If

                                        ' The converted polylines are temporary and never added to
                                        ' the database, so they are disposed here.
                                        AllPrims.Dispose()
                                    End If


                                    ' Each region is disposed after use because regions from
                                    ' CreateFromCurves are not database resident.
                                    R.Dispose()
                                Next

                                'Delete the objects
                                If Acad.GetSystemVariable("DELOBJ") > 0 Then
                                    ObjectErase(ActDbs, ObjIDs)
                                End If

                                ' The message reports how many faces were restored, for example
                                ' "DS> Restored (12) 3dFace Objects".
                                EchoString(ActEdt, "DS> Restored (" & FCC & ") 3dFace Objects", True)


                            Catch ex As Exception
                                ' Any exception while building or reading the regions is reported
                                ' in a message box instead of ending the command.
                                MsgBox("Error Building Region Collection", MsgBoxStyle.Exclamation, "3dFace Reconstruct")
                            Finally

                                'Done with this collection
                                '
                                For Each LI As Line In RLC
                                    ' The flat temporary lines are disposed in Finally, so they
                                    ' are released whether or not region building failed.
                                    LI.Dispose()
                                Next

                            End Try


                        Case "STATS"


                            ' Each selected face becomes one or two triangles, and
                            ' TriangleList.Statistics then summarizes that triangle list.
                            Dim TriList As New List(Of Triangle)

                            For Each ObjID As ObjectId In ObjIDs

                                Dim PrcFace As Face
                                PrcFace = ObjID.GetObject(OpenMode.ForRead)

                                ' Both the raw four vertices and the distinct corners are read;
                                ' the distinct count decides whether the face is one triangle or
                                ' two.
                                Dim Vrt3Ds As List(Of Point3d) = SupExtFace.Points(PrcFace)
                                Dim FaceP3Ds As List(Of Point3d) = SupExtFace.UniquePoints(PrcFace)

                                ' A face with three distinct corners contributes one triangle
                                ' built from those corners.
                                If FaceP3Ds.Count = 3 Then

                                    Dim Tin As New Triangle(FaceP3Ds)
                                    TriList.Add(Tin)

                                Else
                                    ' A four-corner face is split along the 0-2 diagonal into
                                    ' triangles 0-1-2 and 0-2-3, so a square of side 1 adds two
                                    ' triangles of area 0.5.
                                    Dim Tin1 As New Triangle(Vrt3Ds(0), Vrt3Ds(1), Vrt3Ds(2), 0)
                                    Dim Tin2 As New Triangle(Vrt3Ds(0), Vrt3Ds(2), Vrt3Ds(3), 0)
                                    TriList.Add(Tin1)
                                    TriList.Add(Tin2)
                                End If

                            Next

                            ' The statistics come back as name and value text pairs, ready to show
                            ' in the grid.
                            Dim Stats As Dictionary(Of String, String) =
                            TriangleList.Statistics(TriList)

                            Using DGF As New DataGridView

                                ' The grid is filled from the dictionary and shown by
                                ' PromptOutput; the Using block disposes it afterwards.
                                FillFromDictionary(DGF, Stats)

                                PromptOutput(DGF)

                            End Using


                        Case "SUBDIVIDE"

                            Dim RowsOpts As New PromptIntegerOptions(vbCrLf & _
                                                                    "DS> Number of Divisions:")
                            ' Zero and negative division counts are refused by the prompt itself,
                            ' so SubDivide always gets a count of at least 1.
                            RowsOpts.AllowZero = False
                            RowsOpts.AllowNegative = False

                            ' Ten divisions is the default when the user presses Enter.
                            RowsOpts.DefaultValue = 10

                            Dim RowsRes As PromptIntegerResult = _
                                ActEdt.GetInteger(RowsOpts)

                            If RowsRes.Status = PromptStatus.OK Then

                                For Each ObjID As ObjectId In ObjIDs

                                    Dim PrcFace As Face
                                    PrcFace = ObjID.GetObject(OpenMode.ForRead)

                                    ' New sub-faces are created for each source face while the
                                    ' source face stays in place; only the count from the prompt
                                    ' controls how finely it is split.
                                    Dim SubFaces As List(Of Face) = SupExtFace.SubDivide(PrcFace, RowsRes.Value)

                                    For Each SubFace As Face In SubFaces
                                        ' Each sub-face takes the drawing's current defaults
                                        ' before being added to the current space.
                                        SubFace.SetDatabaseDefaults()
                                        ActSpc.AppendEntity(SubFace)
                                        PrcTrn.AddNewlyCreatedDBObject(SubFace, True)
                                    Next
                                Next

                            End If

                        ' No other keyword can arrive here, since GetKeywords accepts only the
                        ' thirteen listed options.
                        Case Else

                    End Select

                    ' The commit saves the work of every branch at once; if an exception skips
                    ' this line, disposing the transaction rolls back all changes.
                    PrcTrn.Commit()

                End Using

            End If

        End If

    End Sub


End Module
