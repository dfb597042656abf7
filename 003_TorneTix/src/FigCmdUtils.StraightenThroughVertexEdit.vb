' Interactive commands for editing survey figures in AutoCAD and Civil 3D: straightening a figure
' between two picked points, tagging vertices with editable elevation labels, drawing a traverse
' from distances and bearings, and moving or re-levelling a single vertex. Each command prompts
' through the active editor, reads a figure's vertices with GenFigures.GetData and writes them
' back with GenFigures.SetData or SetElevList, or hands the figure to GenFigures.FigStraighten.
' Transient graphics from DrawTriangle, DrawLine and DrawPointer mark picks and legs, and
' DrawClear removes them. TagEdit links each temporary MText to its source figure and vertex index
' through xdata under a registered app name, then erases the tags and unregisters the name on
' exit. VertexAdd and VertexCopy only set the command help.
Imports System.Math
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Civ3D = Autodesk.Civil.DatabaseServices
Imports Microsoft.VisualBasic.ControlChars
Imports DotNetSupp
Imports SF = TorneTix.SupExtEntity
Partial Module FigCmdUtils

#Region "SECTOR 4: Edit Figures"

    ''' <summary>
    ''' Picks one figure and then a start point and an end point with endpoint snapping, and passes
    ''' the figure id and both points to GenFigures.FigStraighten; the user's OSMODE is put back
    ''' afterwards.
    ''' </summary>
    Public Sub Straighten()
        SetCommandHelp(ActEdt, "")

        ' Prompt for the figure to straighten

        Dim PromptEntOpts As PromptEntityOptions = New PromptEntityOptions(vbLf + "DS> Select Figure:")
        ' GetEntity takes no selection filter, so the comma-separated DXF names held here are
        ' split and matched against the picked object's DXF name after the pick instead.
        Dim qFltValues As New List(Of TypedValue)
        qFltValues.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))

        Dim Result As PromptEntityResult = ActEdt.GetEntity(PromptEntOpts)

        If Result.Status <> PromptStatus.OK Then Return

        ' Example: a picked LWPOLYLINE is found in the split list (index 0 or more) and goes on; a
        ' CIRCLE gives -1 and the command ends with a message.
        If Array.IndexOf(CStr(qFltValues(0).Value).Split(","c), Result.ObjectId.ObjectClass.DxfName) < 0 Then
            EchoString(ActEdt, "DS> Selected Object Was Not a Figure !!!", True)
            Return
        End If

        Dim Db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

        Using Trans As Transaction = Db.TransactionManager.StartTransaction

            ' The current snap mode is saved first so it can be restored once both points have
            ' been asked for.
            Dim OsnapValue As Short = CType(Core.Application.GetSystemVariable("OSMODE"), Short)

            EchoString(ActEdt, "DS> Osnap set to EndPoint ...", True)
            ' OSMODE 1 is endpoint snap, as the echoed message says, so both picks land on
            ' existing endpoints.
            Core.Application.SetSystemVariable("OSMODE", 1)

            Dim UserPoint1 As Point3d
            Dim PromptPointOpts As New PromptPointOptions(vbCrLf + "DS> Start Point:")
            Dim PromptPointRes As PromptPointResult = ActEdt.GetPoint(PromptPointOpts)

            If PromptPointRes.Status = PromptStatus.OK Then
                UserPoint1 = PromptPointRes.Value
                DrawTriangle(ActEdt, UserPoint1, 10)

                Dim UserPoint2 As Point3d
                PromptPointOpts = New PromptPointOptions(vbCrLf + "DS> Ending Point:")
                ' With a base point set, the cursor drags a rubber-band line from the start point
                ' while the end point is picked.
                PromptPointOpts.UseBasePoint = True
                PromptPointOpts.BasePoint = UserPoint1
                PromptPointRes = ActEdt.GetPoint(PromptPointOpts)

                If PromptPointRes.Status = PromptStatus.OK Then
                    UserPoint2 = PromptPointRes.Value
                    DrawTriangle(ActEdt, UserPoint2, 10)

                    '''OK we have an azimuth

                    GenFigures.FigStraighten(Result.ObjectId, UserPoint1, UserPoint2)
                End If
            End If

            ' The restore sits outside both point checks, so snap mode is reset whether the user
            ' gave both points, one, or none.
            Core.Application.SetSystemVariable("OSMODE", OsnapValue)

            DrawClear(ActEdt)

            Trans.Commit()
        End Using

    End Sub

    '''<summary>Add Editable Text of Feature Vertices</summary>
    Public Sub TagEdit()

        SetCommandHelp(ActEdt, "")
        ActEdt.WriteMessage(vbLf + "DS> Select Figures ...")

        Dim FltValues As New List(Of TypedValue)
        FltValues.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim Filter As New SelectionFilter(FltValues.ToArray)
        Dim Result As PromptSelectionResult = ActEdt.GetSelection(Filter)

        If Result.Status <> PromptStatus.OK Then Return

        Dim RegName As String = "DSMW_TEMPTAG"
        Dim Ids As New List(Of ObjectId)
        ' LUPREC gives the number of decimals used for every label; with LUPREC 3 the format is
        ' "F3", so an elevation of 101.23456 shows as 101.235.
        Dim LUPREC As Integer = Core.Application.GetSystemVariable("LUPREC")

        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction

            Dim BTR As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
            RegAppAdd(ActDbs, RegName)

            For Each ObjId As ObjectId In Result.Value.GetObjectIds
                Dim Entity As Entity = ObjId.GetObject(OpenMode.ForRead)
                ' One MText is made per vertex, placed at the vertex's 3D point and showing its Z,
                ' in the vertex order GenFigures.GetData returns.
                Dim Verts As List(Of Point3d) = Vertex3dList.Points(GenFigures.GetData(Entity))

                For J As Integer = 0 To (Verts.Count - 1)
                    Using MText As New MText
                        MText.SetDatabaseDefaults()
                        MText.Location = Verts(J)
                        MText.Contents = Verts(J).Z.ToString("F" + LUPREC.ToString)
                        BTR.AppendEntity(MText)
                        Trans.AddNewlyCreatedDBObject(MText, True)

                        ' Xdata layout: app name, handle of the source figure, vertex index J. The
                        ' edit branch reads Values(1) as the handle and Values(2) as the index, so
                        ' these positions must stay in step.
                        Dim Types(2) As Short
                        Dim Values(2) As Object
                        Types(0) = DxfCode.ExtendedDataRegAppName : Values(0) = RegName
                        Types(1) = DxfCode.ExtendedDataHandle : Values(1) = ObjId.Handle
                        Types(2) = DxfCode.ExtendedDataInteger32 : Values(2) = J
                        XdataSet(MText, Types, Values)
                        ' Ids holds every tag made here; the Decimals keyword relabels exactly
                        ' these and they are all erased when the command ends.
                        Ids.Add(MText.ObjectId)
                    End Using
                Next J
            Next ObjId          '''entities

            Trans.Commit()
        End Using

        Dim Quit As Boolean = False
        ' Each pass either edits the elevation of one picked tag or runs a keyword tool; eXit or
        ' any status other than OK or Keyword, such as a cancel, ends the loop.
        Do Until Quit

            Dim PromptEntOpts As New PromptEntityOptions(vbLf + "DS> Select Tag or :")
            PromptEntOpts.Keywords.Add("Copy")
            PromptEntOpts.Keywords.Add("Decimals")
            PromptEntOpts.Keywords.Add("Move")
            PromptEntOpts.Keywords.Add("Rotate")
            PromptEntOpts.Keywords.Add("eXit")
            PromptEntOpts.Keywords.Default = "eXit"
            PromptEntOpts.SetRejectMessage("DS> Selected Object Was Not Mtext !!!")
            ' Passing True for exact match lets only MText be picked; anything else shows the
            ' reject message and the prompt repeats.
            PromptEntOpts.AddAllowedClass(GetType(MText), True)
            PromptEntOpts.AllowNone = True
            Dim PromptEntRes As PromptEntityResult = ActEdt.GetEntity(PromptEntOpts)

            If PromptEntRes.Status = PromptStatus.OK Then

                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction

                    Dim MText As MText = PromptEntRes.ObjectId.GetObject(OpenMode.ForWrite)

                    Dim Types() As Short = Nothing
                    Dim Values() As Object = Nothing
                    XdataGet(MText, RegName, Types, Values)

                    ' The stored handle is turned back into the figure's ObjectId, so the edit
                    ' goes to the figure the tag was made from.
                    Dim FigureId As ObjectId = ObjMix2Oid(Values(1))
                    Dim Fig As Entity = FigureId.GetObject(OpenMode.ForRead)
                    Dim Elevs As List(Of Double) = Vertex3dList.Elevations(GenFigures.GetData(Fig))

                    ' The stored vertex index selects the matching entry in the figure's elevation
                    ' list, which relies on GetData returning vertices in the same order as when
                    ' the tags were made.
                    Dim Vtx As Integer = CInt(Values(2))        ''have to force it to an int cause GCType can throw an error
                    Dim PromptDblOpts As New PromptDoubleOptions(vbCrLf + "DS> New Elevation:")
                    ' The current elevation of that vertex is the default, so pressing Enter
                    ' leaves it as it was.
                    PromptDblOpts.DefaultValue = Elevs.Item(Vtx)
                    Dim PromptDblRes As PromptDoubleResult = ActEdt.GetDouble(PromptDblOpts)

                    If PromptDblRes.Status = PromptStatus.OK Then
                        ' Only this entry changes; SetElevList then writes the whole elevation
                        ' list back to the figure.
                        Elevs.Item(Vtx) = PromptDblRes.Value
                        GenFigures.SetElevList(Fig, Elevs)

                        ' The label text is reformatted with the current LUPREC so it matches the
                        ' other tags.
                        MText.Contents = PromptDblRes.Value.ToString("F" + LUPREC.ToString)
                        SupExtPoint3d.SetElevAbsolute(MText.Location, PromptDblRes.Value)
                    End If

                    Trans.Commit()
                End Using


            ElseIf PromptEntRes.Status = PromptStatus.Keyword Then

                Select Case PromptEntRes.StringResult

                    Case "Copy"

                        ' Copy only reads a picked point and puts its Z on the clipboard as text;
                        ' no database object changes.
                        Dim PromptPntOpts As New PromptPointOptions(vbCrLf + "DS> Copy Point Elev:")
                        Dim PromptPntRes As PromptPointResult = ActEdt.GetPoint(PromptPntOpts)

                        If PromptPntRes.Status = PromptStatus.OK Then
                            System.Windows.Forms.Clipboard.Clear()
                            System.Windows.Forms.Clipboard.SetText(CType(PromptPntRes.Value.Z, String))
                            EchoString(ActEdt, "DS> Value of (" + CType(PromptPntRes.Value.Z, String) + ") copyied to clipboard", True)
                        End If
                        Exit Select

                    Case "Decimals"

                        Dim PromptIntOpts As New PromptIntegerOptions(vbCrLf + "DS> Decimal Places:")
                        PromptIntOpts.DefaultValue = LUPREC
                        Dim PromptIntRes As PromptIntegerResult = ActEdt.GetInteger(PromptIntOpts)

                        If PromptIntRes.Status = PromptStatus.OK Then
                            ' Entering the current precision leaves the labels as they are,
                            ' skipping the transaction.
                            If PromptIntRes.Value = LUPREC Then Exit Select
                            LUPREC = PromptIntRes.Value
                            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction

                                ' Every tag is relabelled from its own Location.Z; with LUPREC 2,
                                ' a Z of 100.456 becomes "100.46".
                                For Each Id As ObjectId In Ids
                                    Dim MText As MText = Id.GetObject(OpenMode.ForWrite)
                                    MText.Contents = MText.Location.Z.ToString("F" + LUPREC.ToString)
                                Next Id
                                Trans.Commit()
                            End Using
                        End If
                        Exit Select

                    Case "Move"

                        ' Matching on MTEXT plus the app name limits the selection to tags
                        ' carrying this command's xdata, so other MText in the drawing cannot be
                        ' moved.
                        Dim Types As New List(Of TypedValue)
                        Types.Add(New TypedValue(DxfCode.Start, "MTEXT"))
                        Types.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, RegName))

                        Dim TagFilter As New SelectionFilter(Types.ToArray)
                        Dim TagResult As PromptSelectionResult = ActEdt.GetSelection(TagFilter)

                        If TagResult.Status = PromptStatus.OK Then

                            Dim OldPoint As New PromptPointOptions(vbCrLf + "DS> Starting Point:")
                            Dim OldRes As PromptPointResult = ActEdt.GetPoint(OldPoint)
                            If OldRes.Status = PromptStatus.OK Then

                                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                                    ' DragMove drags the selected tags from the picked starting
                                    ' point inside the open transaction, which is committed
                                    ' afterwards.
                                    DragMove(ActEdt, TagResult.Value, OldRes.Value)
                                    Trans.Commit()
                                End Using
                            End If
                        End If
                        Exit Select

                    Case "Rotate"

                        Dim Types As New List(Of TypedValue)
                        Types.Add(New TypedValue(DxfCode.Start, "MTEXT"))
                        Types.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, RegName))

                        Dim TagFilter As New SelectionFilter(Types.ToArray)
                        Dim TagResult As PromptSelectionResult = ActEdt.GetSelection(TagFilter)

                        If TagResult.Status = PromptStatus.OK Then

                            Dim PromptDblOpts As New PromptDoubleOptions(vbCrLf + "DS> New Angle (Azimuth):")
                            Dim PromptDblRes As PromptDoubleResult = ActEdt.GetDouble(PromptDblOpts)

                            If PromptDblRes.Status = PromptStatus.OK Then

                                ' The typed value is read as an azimuth and converted by
                                ' GenMath.Azimuth2Math before it is set as Rotation on every
                                ' selected tag.
                                Dim Angle As Double = GenMath.Azimuth2Math(PromptDblRes.Value)

                                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                                    For Each ObjId As ObjectId In TagResult.Value.GetObjectIds
                                        Dim MText As MText = ObjId.GetObject(OpenMode.ForWrite)
                                        MText.Rotation = Angle
                                    Next ObjId

                                    Trans.Commit()
                                End Using
                            End If
                        End If
                        Exit Select

                    Case "eXit" : Quit = True

                End Select

            Else
                Quit = True
            End If
        Loop

        ' The tags, which carry xdata under the app name, are erased and committed before
        ' RegAppDel runs in a second transaction.
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            ObjectErase(ActDbs, Ids)
            Trans.Commit()
        End Using

        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            RegAppDel(ActDbs, RegName)
            Trans.Commit()
        End Using

    End Sub

    '''<summary>Traverse Figures</summary>
    Public Sub Traverse()

        Dim PntOpts1 As New PromptPointOptions(vbCrLf + "DS> Starting Point:")
        Dim PntRes1 As PromptPointResult = ActEdt.GetPoint(PntOpts1)
        If PntRes1.Status <> PromptStatus.OK Then Return

        ' Direction is in azimuth degrees, clockwise from north: North 0, East 90, South 180, West
        ' 270, and Right adds 90.
        Dim Direction As Double = 0.0
        ' CloseFig decides the result: -1 discards the traverse (cancel), 0 keeps it open (Enter
        ' or any other status), 1 closes it (the Close keyword).
        Dim CloseFig As Integer = -1
        Dim Quit As Boolean = False
        Dim StartPoint = PntRes1.Value

        DrawPointer(ActEdt, StartPoint, Direction, 10)
        ' TraverseLines holds the vertices, starting with the start point; each consecutive pair
        ' is one leg.
        Dim TraverseLines As New List(Of Point3d)(New Point3d() {StartPoint})  ' save vertex

        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Do Until Quit

                Dim PromptDblOpts As New PromptDistanceOptions(vbCrLf + "DS> Enter Distance or :")

                PromptDblOpts.Keywords.Add("Angle")
                PromptDblOpts.Keywords.Add("Close")
                PromptDblOpts.Keywords.Add("Flip")
                PromptDblOpts.Keywords.Add("Left")
                PromptDblOpts.Keywords.Add("Right")
                PromptDblOpts.Keywords.Add("North")
                PromptDblOpts.Keywords.Add("South")
                PromptDblOpts.Keywords.Add("East")
                PromptDblOpts.Keywords.Add("West")


                ' Undo is offered only once at least one leg exists, so removing a vertex always
                ' leaves the start point in the list.
                If TraverseLines.Count > 1 Then PromptDblOpts.Keywords.Add("Undo")
                PromptDblOpts.AllowNone = True
                Dim PromptDblRes As PromptDoubleResult = ActEdt.GetDistance(PromptDblOpts)

                ' Transient graphics are cleared and all legs redrawn after every prompt, so the
                ' display always matches TraverseLines.
                DrawClear(ActEdt)

                If TraverseLines.Count > 1 Then
                    For I As Integer = 0 To (TraverseLines.Count - 2)
                        DrawLine(ActEdt, TraverseLines(I + 0), TraverseLines(I + 1), 1)
                    Next I
                End If

                If PromptDblRes.Status = PromptStatus.Keyword Then
                    Select Case PromptDblRes.StringResult.ToUpper

                        Case "ANGLE"
                            Dim PromptAngOpts As New PromptAngleOptions(vbCrLf + "DS> Enter or Pick Two Points for New Angle Direction:")
                            PromptAngOpts.BasePoint = StartPoint
                            PromptAngOpts.UseBasePoint = True
                            Dim PromptAngRes As PromptDoubleResult = ActEdt.GetAngle(PromptAngOpts)
                            If PromptAngRes.Status = PromptStatus.OK Then
                                ' GetAngle returns a math angle, which is converted to an azimuth
                                ' to match how Direction is kept.
                                Direction = GenMath.Math2Azimuth(PromptAngRes.Value)
                            End If

                        Case "CLOSE" : Quit = True : CloseFig = 1
                        Case "EAST" : Direction = 90.0
                        Case "FLIP" : Direction += 180.0
                        ' Left, Right and Flip turn relative to the current direction, unlike the
                        ' compass keywords, which set it outright.
                        Case "LEFT" : Direction -= 90.0
                        Case "NORTH" : Direction = 0.0
                        Case "RIGHT" : Direction += 90.0
                        Case "SOUTH" : Direction = 180.0

                        Case "UNDO"
                            ' After the last vertex is removed, the previous vertex becomes the
                            ' point the next leg starts from, and the legs are redrawn without the
                            ' removed one.
                            If (TraverseLines.Count > 0) Then
                                TraverseLines.RemoveAt(TraverseLines.Count - 1)
                                StartPoint = TraverseLines(TraverseLines.Count - 1)

                                DrawClear(ActEdt)
                                If (TraverseLines.Count > 1) Then
                                    For I As Integer = 0 To (TraverseLines.Count - 2)
                                        DrawLine(ActEdt, TraverseLines(I + 0), TraverseLines(I + 1), 1)
                                    Next I
                                End If
                            End If


                        Case "WEST" : Direction = 270.0

                    End Select

                    If Quit = False Then
                        ' One wrap brings the turn keywords back into range: from 0, Left gives
                        ' -90, which becomes 270; from 270, Flip gives 450, which becomes 90.
                        If Direction < 0 Then
                            Direction = (360.0 - Abs(Direction))
                        ElseIf Direction > 360.0 Then
                            Direction = (Direction - 360.0)
                        End If
                    End If

                ElseIf PromptDblRes.Status = PromptStatus.OK Then
                    Dim Distance As Double = PromptDblRes.Value
                    ' The new vertex lies Distance along the azimuth from the current point, and
                    ' it becomes the start of the next leg.
                    Dim Pnt2 As Point3d = PntPolar(StartPoint, Direction, Distance, Double.MinValue)

                    DrawLine(ActEdt, StartPoint, Pnt2, 1)

                    TraverseLines.Add(Pnt2)
                    StartPoint = Pnt2

                ElseIf PromptDblRes.Status = PromptStatus.Cancel Then
                    ' A cancel ends the loop and discards every leg.
                    Quit = True
                    CloseFig = -1
                Else
                    ' Enter with no distance gives a status other than OK, Keyword or Cancel, so
                    ' the traverse is kept as an open polyline.
                    Quit = True
                    CloseFig = 0
                End If

                DrawPointer(ActEdt, StartPoint, Direction, 10)
            Loop

            ' At least two vertices are needed for a polyline; a lone start point creates nothing.
            If CloseFig > -1 Then
                If TraverseLines.Count > 1 Then
                    Dim PolyId As ObjectId = ObjectId.Null
                    Using Trans1 As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim PolyLBtr As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                        Using Pol As New Polyline(TraverseLines.Count)
                            Pol.SetDatabaseDefaults()
                            For J As Integer = 0 To (TraverseLines.Count - 1)
                                ' Vertices are flattened to 2D with zero bulge and widths, so each
                                ' leg is a straight segment and the Z values are dropped.
                                Pol.AddVertexAt(J, SupExtPoint3d.To2D(TraverseLines.Item(J)), 0, 0, 0)
                            Next J
                            ' Plinegen makes the linetype pattern run continuously across the
                            ' vertices instead of restarting at each one.
                            Pol.Plinegen = True
                            Pol.Closed = IIf(CloseFig = 1, True, False)
                            PolyLBtr.AppendEntity(Pol)
                            Trans1.AddNewlyCreatedDBObject(Pol, True)
                            PolyId = Pol.ObjectId
                        End Using
                        Trans1.Commit()
                    End Using

                    ' FeatureAdd runs only after Trans1 has committed, so it gets the id of a
                    ' polyline already in the database.
                    FeatureAdd(PolyId, "Common", "Standard", Nothing)
                End If
            End If
            Trans.Commit()
        End Using

        DrawClear(ActEdt)

    End Sub

    Public Sub VertexAdd()

        SetCommandHelp(ActEdt, "")

    End Sub

    Public Sub VertexCopy()

        SetCommandHelp(ActEdt, "")


    End Sub

    Public Sub VertexEdit()

        SetCommandHelp(ActEdt, "")

        ' Each picked point selects the figure vertex nearest to it in plan; a new location
        ' (Enter keeps it) and a new elevation (Enter keeps it) are asked for. Enter ends.
        Dim FigRes As PromptEntityResult = VertexFigure()
        ' VertexFigure returns Nothing when no figure was chosen, and the command ends without
        ' prompting for vertices.
        If FigRes Is Nothing Then Exit Sub
        Do
            Dim PntRes As PromptPointResult = ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> Vertex to Edit:"))
            If PntRes.Status <> PromptStatus.OK Then Exit Do
            ' Each vertex edit has its own transaction, so edits already committed stay when a
            ' later prompt ends the loop; leaving early disposes this transaction without writing
            ' the vertex.
            Using ComTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                ' The figure is read again on every pass, so the nearest-vertex search sees the
                ' moves made by earlier passes.
                Dim FigEnt As Entity = FigRes.ObjectId.GetObject(OpenMode.ForWrite)
                Dim FigVtx As List(Of Vertex3d) = GenFigures.GetData(FigEnt)
                ' VertexNearest gives the index of the vertex closest to the picked point, and
                ' that vertex's point becomes the base for the location prompt.
                Dim VtxInd As Integer = VertexNearest(FigVtx, PntRes.Value)
                Dim VtxPnt As Point3d = FigVtx.Item(VtxInd).Point
                DrawTriangle(ActEdt, VtxPnt, 10)
                Dim LocOpt As New PromptPointOptions(vbCrLf & "DS> New Location <Keep>:")
                LocOpt.AllowNone = True
                LocOpt.UseBasePoint = True
                LocOpt.BasePoint = VtxPnt
                Dim LocRes As PromptPointResult = ActEdt.GetPoint(LocOpt)
                If LocRes.Status = PromptStatus.OK Then
                    ' A new location changes only X and Y; Z is kept here and set from the
                    ' elevation prompt next.
                    VtxPnt = New Point3d(LocRes.Value.X, LocRes.Value.Y, VtxPnt.Z)
                ElseIf LocRes.Status <> PromptStatus.None Then
                    Exit Do
                End If
                Dim ElvOpt As New PromptDoubleOptions(vbCrLf & "DS> New Elevation:")
                ' The vertex's current Z is the default, so Enter keeps the elevation.
                ElvOpt.DefaultValue = VtxPnt.Z
                Dim ElvRes As PromptDoubleResult = ActEdt.GetDouble(ElvOpt)
                If ElvRes.Status <> PromptStatus.OK Then Exit Do
                ' The changed vertex is put back into the list, and SetData writes the whole list
                ' back to the figure.
                FigVtx.Item(VtxInd).Point = New Point3d(VtxPnt.X, VtxPnt.Y, ElvRes.Value)
                GenFigures.SetData(FigEnt, FigVtx)
                ComTrans.Commit()
            End Using
            ' The vertex marker is cleared after each edit; the clear after the loop also covers
            ' passes left by Exit Do, which skip this line.
            DrawClear(ActEdt)
        Loop
        DrawClear(ActEdt)

    End Sub

#End Region

End Module
