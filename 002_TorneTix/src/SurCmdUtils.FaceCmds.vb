' Runs one AutoCAD command that offers a menu of edits and reports for 3D faces. It asks for an
' option and stores the choice in the registry as the next default. It then takes a selection
' filtered to 3DFACE entities, or to LINE entities for Restore, and runs the chosen branch inside
' a single transaction that is committed once at the end. Most branches work on the selected ids
' only, but the Edges sub-options act on every 3DFACE in the drawing. Geometry built outside the
' database, such as temporary polylines, regions and lines, is disposed of by the branch that made
' it.
Imports DotNetSupp
Imports DotNetSupp.GenInteger
Imports DotNetSupp.GenDouble
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Reflection

Imports System.Windows.Forms
Imports System.Runtime.InteropServices.Marshal
Imports DotNetSupp.GdbData

Partial Public Module SurCmdUtils

    ''' <summary>
    ''' Registered in the 3DS group as 3DSFACE. UsePickSet lets an existing pick set answer the
    ''' selection prompt, and Transparent lets the command start while another command is active.
    ''' </summary>
    <CommandMethod("3DS", "3DSFACE", CommandFlags.Modal Or CommandFlags.Redraw Or CommandFlags.UsePickSet Or CommandFlags.Transparent)> Public Sub FaceCmds()
        SetCommandHelp(ActEdt, "")
        Dim POpt As New PromptKeywordOptions(vbCrLf & "DS> Option:")
        POpt.Keywords.Add("Boundaries")
        POpt.Keywords.Add("Direction")
        POpt.Keywords.Add("edGes")
        POpt.Keywords.Add("Elevation")
        POpt.Keywords.Add("eXplode")
        POpt.Keywords.Add("Location")
        POpt.Keywords.Add("Merge")
        POpt.Keywords.Add("Normals")
        POpt.Keywords.Add("Offsets")
        POpt.Keywords.Add("Point")
        POpt.Keywords.Add("Restore")
        POpt.Keywords.Add("Stats")
        POpt.Keywords.Add("subdiVide")
        ' The default keyword is the option chosen last time, read from the registry value written
        ' after a successful prompt; Stats is used until a value has been stored.
        POpt.Keywords.Default = RegGetValue("C3DTools", "SurFacCmd", "PrcOpt", "Stats")
        Dim PRes As PromptResult = ActEdt.GetKeywords(POpt)
        ' Both OK and Other go ahead with the keyword string. A cancel or any other status ends
        ' the command without opening a transaction.
        If PRes.Status = PromptStatus.OK Or PRes.Status = PromptStatus.Other Then

            ' The choice is saved before the selection is made, so it becomes the next default
            ' even if the selection is then cancelled.
            RegPutValue("C3DTools", "SurFacCmd", "PrcOpt", PRes.StringResult)
            Dim FltResBox(0) As TypedValue
            ' Restore rebuilds faces from lines, so it filters for LINE; every other option
            ' filters for 3DFACE. The filter is a single DxfCode.Start (entity type) entry.
            Dim TxtStr As String = IIf(PRes.StringResult.ToUpper = "RESTORE", "LINE", "3DFACE")
            FltResBox.SetValue(New TypedValue(DxfCode.Start, TxtStr), 0)
            Dim SSFlt As New SelectionFilter(FltResBox)
            Dim PSSRes As PromptSelectionResult = ActEdt.GetSelection(SSFlt)
            If PSSRes.Status = PromptStatus.OK Then
                ' The ids are copied into a list so that the Explode, Merge and Restore branches
                ' can enumerate them and pass them to ObjectErase.
                Dim FcColl As New List(Of ObjectId)(PSSRes.Value.GetObjectIds)
                Dim SrcDwg As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

                ' Every branch shares this transaction. ObjectId.GetObject calls resolve through
                ' the top transaction, so faces opened that way are committed or discarded
                ' together with it.
                Using CmdTrans As Transaction = SrcDwg.TransactionManager.StartTransaction
                    Dim TxBlkTbl As BlockTable
                    Dim TxBlkTblRec As BlockTableRecord
                    TxBlkTbl = SrcDwg.BlockTableId.GetObject(OpenMode.ForWrite)
                    ' Model space is opened for write here and used by Normals, Offsets, Restore
                    ' and Subdivide. Boundaries and Explode append to ActSpc instead.
                    TxBlkTblRec = CmdTrans.GetObject(TxBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' The result is upper-cased before matching, so mixed-case keywords such as
                    ' edGes, eXplode and subdiVide match EDGES, EXPLODE and SUBDIVIDE.
                    Select Case PRes.StringResult.ToUpper
                        Case Is = "BOUNDARIES"

                            ' The start time is kept so the closing message can report elapsed
                            ' seconds to four decimals.
                            Dim StartTime As Date = Now
                            EchoString(ActEdt, "DS> Dissolving Faces, Forming Polylines ... ", False)
                            DoEvents()
                            Dim FaceColl As New DBObjectCollection

                            For Each FcObjId As ObjectId In FcColl

                                ' Each face's distinct vertices become a closed lightweight
                                ' polyline in plan. The polylines live only in memory and are used
                                ' to build regions.
                                Dim FcVerts As List(Of Point3d) = UniquePoints(FcObjId.GetObject(OpenMode.ForRead))
                                Dim Pline As New Polyline(FcVerts.Count)

                                For I As Integer = 0 To FcVerts.Count - 1
                                    ' Vertices are added in UniquePoints order with zero bulge and
                                    ' zero start and end widths, so every edge is straight.
                                    Pline.AddVertexAt(I, To2D(FcVerts(I)), 0.0, 0.0, 0.0)
                                Next
                                Pline.Closed = True

                                ' Outlines with no plan area are left out, for example a vertical
                                ' face or one whose vertices are collinear in plan. Only faces
                                ' that cover area reach region creation.
                                If Pline.Area > 0 Then FaceColl.Add(Pline)

                            Next

                            '   Create the Outer Boundary(ies) ======================:
                            If FaceColl.Count > 0 Then
                            ' One region is built per closed polyline. Everything below depends on
                            ' at least one region coming back, and the guard above only ensures
                            ' there was at least one input curve.
                            Dim RgnColl As DBObjectCollection = Region.CreateFromCurves(FaceColl)

                            ' The first region is the accumulator. Uniting each later region into
                            ' it dissolves the shared interior edges, so only the outline of the
                            ' combined area remains.
                            Using Rgn As Region = RgnColl(0)

                                For I As Integer = 1 To RgnColl.Count - 1
                                    Rgn.BooleanOperation(BooleanOperationType.BoolUnite, RgnColl(I))
                                    ' Each region that has been united into the first is disposed
                                    ' straight away because it is never added to the database.
                                    RgnColl(I).Dispose()
                                Next

                                ' The combined region is turned into polylines, and each one is
                                ' appended to the current space and registered with the
                                ' transaction.
                                Dim OtrBndColl As DBObjectCollection = Rgn.ToPolylines

                                For Each DBObj As DBObject In OtrBndColl
                                    ActSpc.AppendEntity(DBObj)
                                    CmdTrans.AddNewlyCreatedDBObject(DBObj, True)
                                Next

                            End Using
                            End If

                            ' The per-face polylines were never made database-resident, so they
                            ' are disposed here whether or not regions were built.
                            For Each DBObj As DBObject In FaceColl
                                DBObj.Dispose()
                            Next

                            EchoString(ActEdt, "DS> Dissolving Faces, Forming Polylines ... " & (Now.Subtract(StartTime).TotalSeconds).ToString("0.0000 Seconds"), True)
                            DoEvents()

                        Case Is = "DIRECTION"
                            Dim POpt1 As New PromptKeywordOptions(vbCrLf & "DS> Set Direction ")
                            POpt1.Keywords.Add("clockWise")
                            POpt1.Keywords.Add("Counterclockwise")
                            POpt1.Keywords.Default = "Counterclockwise"
                            Dim PRes1 As PromptResult = ActEdt.GetKeywords(POpt1)
                            If PRes1.Status = PromptStatus.OK Or PRes1.Status = PromptStatus.Other Then
                                ' True means clockwise is wanted. A face is upgraded to write and
                                ' reversed only when IsClockwise disagrees, so faces already in
                                ' the right direction stay read-only.
                                Dim FcDir As Boolean = IIf(PRes1.StringResult = "clockWise", True, False)
                                For Each FcObjId As ObjectId In FcColl
                                    Dim FcEnt As Face = FcObjId.GetObject(OpenMode.ForRead)
                                    If IsClockwise(FcEnt) <> FcDir Then
                                        FcEnt.UpgradeOpen()
                                        Reverse(FcEnt)
                                    End If
                                Next
                            End If

                        Case Is = "EDGES"
                            Dim POpt1 As New PromptKeywordOptions(vbCrLf & "DS> SubOption:")
                            POpt1.Keywords.Add("Display")
                            POpt1.Keywords.Add("oN")
                            POpt1.Keywords.Add("Off")
                            POpt1.Keywords.Default = "Display"
                            Dim PRes1 As PromptResult = ActEdt.GetKeywords(POpt1)
                            ' The Edges sub-prompt proceeds only on OK, unlike the main and
                            ' Direction prompts, which also accept Other.
                            If PRes1.Status = PromptStatus.OK Then
                                Select Case PRes1.StringResult.ToUpper
                                    ' Display draws temporary vectors in colour 7 along the four
                                    ' edges of every 3DFACE in the drawing, whatever was selected.
                                    ' The vectors are screen-only and disappear on the next regen.
                                    Case Is = "DISPLAY"
                                        EchoString(ActEdt, "DS> Displaying All Faces ... ", False)
                                        Dim TypVal(0) As TypedValue
                                        TypVal.SetValue(New TypedValue(DxfCode.Start, "3DFACE"), 0)
                                        Dim SSFlt As New SelectionFilter(TypVal)
                                        Dim PSSRes As PromptSelectionResult = ActEdt.SelectAll(SSFlt)
                                        If PSSRes.Status = PromptStatus.OK Then
                                            For Each FcObjId As ObjectId In PSSRes.Value.GetObjectIds
                                                Dim FcEnt As Face = CmdTrans.GetObject(FcObjId, OpenMode.ForRead)
                                                ' The edges run 0-1, 1-2, 2-3 and 3-0, closing the
                                                ' loop back to vertex 0. Edges hidden on the entity
                                                ' are drawn as well, which shows the full mesh.
                                                ActEdt.DrawVector(FcEnt.GetVertexAt(0), FcEnt.GetVertexAt(1), 7, False)
                                                ActEdt.DrawVector(FcEnt.GetVertexAt(1), FcEnt.GetVertexAt(2), 7, False)
                                                ActEdt.DrawVector(FcEnt.GetVertexAt(2), FcEnt.GetVertexAt(3), 7, False)
                                                ActEdt.DrawVector(FcEnt.GetVertexAt(3), FcEnt.GetVertexAt(0), 7, False)

                                            Next
                                        End If
                                        EchoString(ActEdt, "DS> Displaying All Faces ... Done.", True)
                                    ' On and Off reopen every 3DFACE in the drawing for write and
                                    ' set all four edge flags. Indexes 0 to 3 cover the same four
                                    ' edges that Display draws.
                                    Case Is = "ON"
                                        EchoString(ActEdt, "DS> Turning On All Face Edges ... ", False)
                                        Dim TypVal(0) As TypedValue
                                        TypVal.SetValue(New TypedValue(DxfCode.Start, "3DFACE"), 0)
                                        Dim SSFlt As New SelectionFilter(TypVal)
                                        Dim PSSRes As PromptSelectionResult = ActEdt.SelectAll(SSFlt)
                                        If PSSRes.Status = PromptStatus.OK Then
                                            For Each FcObjId As ObjectId In PSSRes.Value.GetObjectIds
                                                Dim FcEnt As Face = CmdTrans.GetObject(FcObjId, OpenMode.ForWrite)
                                                For I As Short = 0 To 3
                                                    FcEnt.MakeEdgeVisibleAt(I)
                                                Next
                                            Next
                                        End If
                                        EchoString(ActEdt, "DS> Turning On All Face Edges ... Done.", True)
                                    Case Is = "OFF"
                                        EchoString(ActEdt, "DS> Turning Off All Face Edges ... ", False)
                                        Dim TypVal(0) As TypedValue
                                        TypVal.SetValue(New TypedValue(DxfCode.Start, "3DFACE"), 0)
                                        Dim SSFlt As New SelectionFilter(TypVal)
                                        Dim PSSRes As PromptSelectionResult = ActEdt.SelectAll(SSFlt)
                                        If PSSRes.Status = PromptStatus.OK Then
                                            For Each FcObjId As ObjectId In PSSRes.Value.GetObjectIds
                                                Dim FcEnt As Face = CmdTrans.GetObject(FcObjId, OpenMode.ForWrite)
                                                For I As Short = 0 To 3
                                                    FcEnt.MakeEdgeInvisibleAt(I)
                                                Next
                                            Next
                                        End If
                                        EchoString(ActEdt, "DS> Turning Off All Face Edges ... Done.", True)
                                End Select
                            End If

                        Case Is = "ELEVATION"
                            Dim POpt1 As New PromptKeywordOptions(vbCrLf & "DS> SubOption:")
                            POpt1.Keywords.Add("Flatten")
                            POpt1.Keywords.Add("Elevate")

                            POpt1.Keywords.Default = "Flatten"
                            Dim PRes1 As PromptResult = ActEdt.GetKeywords(POpt1)
                            If PRes1.Status = PromptStatus.OK Then
                                Dim Prmpt As String = ""
                                ' The sub-option is compared to the exact keyword Flatten;
                                ' anything else is treated as Elevate. The same value also picks
                                ' the wording of the number prompt.
                                If PRes1.StringResult = "Flatten" Then
                                    Prmpt = "DS> Flatten Elevation:"
                                Else
                                    Prmpt = "DS> Vertical Difference:"
                                End If
                                Dim POpt2 As New PromptDoubleOptions(vbCrLf & Prmpt)
                                POpt2.DefaultValue = 0
                                Dim PRes2 As PromptDoubleResult = ActEdt.GetDouble(POpt2)
                                ' Flatten treats the entered value as an absolute target elevation
                                ' passed to Flatten. Elevate treats it as a relative Z shift.
                                If PRes2.Status = PromptStatus.OK Then
                                    If PRes1.StringResult = "Flatten" Then
                                        For Each FcObjId As ObjectId In FcColl
                                            Dim FcEnt As Face = FcObjId.GetObject(OpenMode.ForWrite)
                                            Flatten(FcEnt, PRes2.Value)
                                        Next
                                    Else
                                        ' A zero difference skips the loop, so faces are neither
                                        ' opened for write nor transformed.
                                        Select Case PRes2.Value
                                            Case 0
                                                ' do nothing
                                            Case Else
                                                ' Only Z changes. For example, entering -1.5 moves
                                                ' every vertex of each selected face down by 1.5
                                                ' while X and Y stay the same.
                                                Dim Displacement As New Vector3d(0, 0, PRes2.Value)

                                                For Each FcObjId As ObjectId In FcColl
                                                    Dim FcEnt As Face = FcObjId.GetObject(OpenMode.ForWrite)
                                                    FcEnt.TransformBy(Matrix3d.Displacement(Displacement))
                                                Next
                                        End Select

                                    End If

                                End If

                            End If

                        Case Is = "EXPLODE"
                            Dim FcLnColl As New List(Of Segment)
                            For Each FcObjId As ObjectId In FcColl

                                Dim FcEnt As Face = FcObjId.GetObject(OpenMode.ForWrite)

                                For I As Integer = 0 To 3
                                    Dim V1 As Integer = I
                                    Dim V2 As Integer = IIf(I < 3, I + 1, 0)
                                    Dim SegTmp As New Segment(FcEnt.GetVertexAt(V1), FcEnt.GetVertexAt(V2))

                                    ' Edges with no plan length are skipped. These include an edge
                                    ' between two repeated vertices and any purely vertical edge.
                                    ' The endpoint check keeps an edge shared by two neighbouring
                                    ' faces from being added twice.
                                    If SegTmp.Length2D > 0 Then
                                        If SegmentList.Contains(FcLnColl, SegTmp.BegPnt, SegTmp.EndPnt) = False Then
                                            FcLnColl.Add(SegTmp)
                                        End If
                                    End If
                                Next

                            Next

                            ' One LINE is created per kept segment in the current space. The
                            ' original faces are erased only after all the lines exist.
                            For Each SegItem As Segment In FcLnColl
                                Dim LnTmp As New Line(SegItem.BegPnt, SegItem.EndPnt)
                                ActSpc.AppendEntity(LnTmp)
                                CmdTrans.AddNewlyCreatedDBObject(LnTmp, True)
                            Next

                            ObjectErase(ActDbs, FcColl)

                        Case Is = "LOCATION"
                            Dim OptStatus As Boolean = False
                            ' The loop keeps asking for points until the point prompt returns
                            ' anything but OK, so several spot elevations can be placed in one
                            ' run.
                            Do Until OptStatus = True
                                Dim POpt1 As New PromptPointOptions(vbLf & "DS> Pick Point:")
                                Dim PRes1 As PromptPointResult = ActEdt.GetPoint(POpt1)
                                If PRes1.Status = PromptStatus.OK Then
                                    For Each FcObjId As ObjectId In FcColl
                                        Dim FcVerts As List(Of Point3d) = UniquePoints(FcObjId.GetObject(OpenMode.ForWrite))
                                        ' Faces are tested in selection order, and only the first
                                        ' whose distinct vertices enclose the pick is used. A
                                        ' Triangle built from those vertices supplies the
                                        ' elevation at the picked X and Y.
                                        If Encloses(FcVerts, PRes1.Value) Then
                                            Dim FcTri As New Triangle(FcVerts)
                                            Dim Elevation As Double = FcTri.ElevationAt(PRes1.Value)
                                            ' ElevationAt signals no usable value with
                                            ' Double.MinValue, and in that case no point is made.
                                            If Elevation > Double.MinValue Then
                                                Dim PtList As New List(Of SurveyPoint)
                                                Dim TmpPt As New SurveyPoint
                                                TmpPt.Point = "<Auto>" : TmpPt.Northing = PRes1.Value.Y : TmpPt.Easting = PRes1.Value.X : TmpPt.Elevation = Elevation
                                                PtList.Add(TmpPt)
                                                ' Points.Add is given one SurveyPoint with an
                                                ' automatic name. If it returns fewer items than
                                                ' were sent, the point was not created and an error
                                                ' is echoed.
                                                If Points.Add(PtList, True, "").Count < PtList.Count Then
                                                    EchoString(ActEdt, "DS> Error Creating Point !!!", True) : Exit For
                                                End If
                                            End If
                                            ' Once an enclosing face has been handled, the search
                                            ' stops, even if no point was made from it.
                                            Exit For
                                        End If
                                    Next
                                Else
                                    OptStatus = True
                                End If
                            Loop


                        Case Is = "MERGE"
                            If FcColl.Count > 1 Then
                                Const MinPoints As Integer = 3
                                Dim ProcObjs As New List(Of ObjectId)
                                Dim DelObjs As New List(Of ObjectId)

                                For Each FcObjId As ObjectId In FcColl

                                    ' ProcObjs holds faces that have already been grown into
                                    ' quadrilaterals, and DelObjs holds triangles absorbed into
                                    ' them. Faces in either list are skipped both as the base and
                                    ' as a partner, so no face takes part in two merges.
                                    If ProcObjs.Contains(FcObjId) = False AndAlso DelObjs.Contains(FcObjId) = False Then

                                        Dim FcObjEnt As Face = FcObjId.GetObject(OpenMode.ForWrite)
                                        Dim FcVerts As List(Of Point3d) = UniquePoints(FcObjEnt)

                                        ' Only faces with exactly three distinct vertices are
                                        ' merged, and only with another such face.
                                        If FcVerts.Count = MinPoints Then

                                            For Each MgFcId As ObjectId In FcColl

                                                If MgFcId.Equals(FcObjId) = False AndAlso ProcObjs.Contains(MgFcId) = False AndAlso DelObjs.Contains(MgFcId) = False Then
                                                    Dim MgFcVerts As List(Of Point3d) = UniquePoints(MgFcId.GetObject(OpenMode.ForWrite))
                                                    If MgFcVerts.Count = MinPoints Then
                                                        ' Two shared vertices mean the triangles share an
                                                        ' edge. After those two are removed, the partner's
                                                        ' third vertex is left as the single point to add.
                                                        Dim MatchPnts As List(Of Point3d) = Contains(FcVerts, MgFcVerts)
                                                        If MatchPnts.Count = 2 Then
                                                            ' The target area is the sum of both triangles'
                                                            ' absolute areas. The merged outline must reproduce
                                                            ' it to within 0.0001.
                                                            Dim FcObjArea As Double = Math.Abs(Area(FcVerts)) + Math.Abs(Area(MgFcVerts))
                                                            MgFcVerts.Remove(MatchPnts(0)) : MgFcVerts.Remove(MatchPnts(1))
                                                            Dim FcTestVerts As New List(Of Point3d)
                                                            ' The new vertex is tried at insertion positions 1,
                                                            ' 2 and 3 of a fresh copy of the base triangle.
                                                            ' Example: with A(0,0), B(1,0), C(0,1) and partner
                                                            ' vertex D(1,1), position 2 gives A B D C, the unit
                                                            ' square with area 1, which equals 0.5 + 0.5 and is
                                                            ' accepted.
                                                            For I As Integer = 1 To MinPoints
                                                                FcTestVerts = New List(Of Point3d)(FcVerts.ToArray)
                                                                FcTestVerts.Insert(I, MgFcVerts(0))
                                                                If FuzzEqual(Math.Abs(Area(FcTestVerts)), FcObjArea, 0.0001) Then
                                                                    ' SetPoints writes the four vertices back to the
                                                                    ' base face, and the face is coloured red (index 1)
                                                                    ' so merged results stand out.
                                                                    SetPoints(FcObjEnt.ObjectId, FcTestVerts, 1)
                                                                    FcObjEnt.ColorIndex = 1
                                                                    ProcObjs.Add(FcObjId)
                                                                    DelObjs.Add(MgFcId)
                                                                End If
                                                            Next
                                                            ' Once the base face has merged, the partner search
                                                            ' stops and the outer loop moves on.
                                                            If ProcObjs.Contains(FcObjId) Then Exit For
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                                ' Absorbed triangles are erased only after the loop, so no id in
                                ' FcColl is erased while the lists are still being consulted.
                                ObjectErase(ActDbs, DelObjs)
                            Else
                                EchoString(ActEdt, "DS> Merge requires two or more selected faces !!!", True)
                            End If

                        Case Is = "NORMALS"
                            Dim POpt1 As New PromptDoubleOptions(vbCrLf & "DS> Vector Scale:")
                            POpt1.DefaultValue = 1
                            Dim PRes1 As PromptDoubleResult = ActEdt.GetDouble(POpt1)
                            If PRes1.Status = PromptStatus.OK Then
                                For Each FcObjId As ObjectId In FcColl
                                    Dim FcEnt As Face = FcObjId.GetObject(OpenMode.ForRead)

                                    ' Normals are drawn only for faces that IsTriangle accepts;
                                    ' other selected faces are skipped.
                                    If IsTriangle(FcEnt) Then
                                        Using NmLine As New Line

                                            NmLine.SetDatabaseDefaults()
                                            Dim NMV As Vector3d

                                            ' The line starts at the face centroid and ends at the
                                            ' centroid plus the normal times the entered scale. A
                                            ' scale of 2 doubles its length, and a negative scale
                                            ' points it the other way.
                                            NMV = Normal(FcEnt)
                                            NMV = NMV.MultiplyBy(PRes1.Value)
                                            NmLine.StartPoint = Centroid(FcEnt)
                                            NmLine.EndPoint = NmLine.StartPoint.Add(NMV)
                                            TxBlkTblRec.AppendEntity(NmLine)
                                            CmdTrans.AddNewlyCreatedDBObject(NmLine, True)

                                        End Using
                                    End If
                                Next
                            End If
                        Case Is = "OFFSETS"
                            Dim POpt1 As New PromptDoubleOptions(vbCrLf & "DS> Offset Distance:")
                            POpt1.DefaultValue = 1
                            Dim PRes1 As PromptDoubleResult = ActEdt.GetDouble(POpt1)
                            If PRes1.Status = PromptStatus.OK Then
                                For Each FcObjId As ObjectId In FcColl
                                    Dim FcEnt As Face = FcObjId.GetObject(OpenMode.ForRead)

                                    If IsTriangle(FcEnt) Then
                                        ' The clone goes on the current layer with colour ByLayer
                                        ' (256), whatever the source face's layer and colour were.
                                        Using Fc As Face = FcEnt.Clone
                                            Fc.LayerId = ActDbs.Clayer
                                            Fc.ColorIndex = 256
                                            Dim NMV As Vector3d

                                            NMV = Normal(FcEnt)
                                            NMV = NMV.MultiplyBy(PRes1.Value)
                                            ' The copy is moved along the source face's normal
                                            ' times the entered distance, and the original face
                                            ' stays where it is. A negative distance offsets to
                                            ' the opposite side.
                                            Fc.TransformBy(Matrix3d.Displacement(NMV))

                                            TxBlkTblRec.AppendEntity(Fc)
                                            CmdTrans.AddNewlyCreatedDBObject(Fc, True)
                                        End Using

                                    End If
                                Next
                            End If
                        Case Is = "POINT"
                            Dim PntPrompt As New PromptPointOptions(vbLf & "DS> New Point:")
                            Dim PntResult As PromptPointResult = ActEdt.GetPoint(PntPrompt)
                            If PntResult.Status = PromptStatus.OK Then
                                ' GetRadius gives a capture radius around the new point. Zero or
                                ' less ends the option without touching any face.
                                Dim PickRad As Double = GetRadius(ActEdt, PntResult.Value)
                                If PickRad > 0 Then
                                    For Each FcObjId As ObjectId In FcColl
                                        Dim FcEnt As Face = FcObjId.GetObject(OpenMode.ForWrite)

                                        For I As Integer = 0 To 3
                                            Dim Vert As Point3d = FcEnt.GetVertexAt(I)
                                            ' Every vertex of every selected face that lies within
                                            ' the radius is moved onto the new point. This snaps
                                            ' shared corners of neighbouring faces to one
                                            ' location, and a face may have several vertices
                                            ' moved.
                                            If Distance(Vert, PntResult.Value, False) <= PickRad Then
                                                FcEnt.SetVertexAt(I, PntResult.Value)
                                            End If

                                        Next
                                    Next
                                End If
                            End If
                        Case Is = "RESTORE"
                            Dim FaceCount As Integer = 0
                            Dim SegCol As New List(Of Segment)
                            Dim FacePoints As New List(Of Point3d)

                            For Each FcObjId As ObjectId In FcColl

                                Dim FcEnt As Line = FcObjId.GetObject(OpenMode.ForRead)
                                ' CheckAdd collects the line end points in 3D. Their Z values are
                                ' the only source of elevation for the rebuilt faces.
                                Call CheckAdd(FacePoints, FcEnt.StartPoint)
                                Call CheckAdd(FacePoints, FcEnt.EndPoint)
                                ' Segments with no plan length are dropped, and the endpoint check
                                ' stops the same line from being added twice.
                                Dim FcSeg As New Segment(FcEnt.StartPoint, FcEnt.EndPoint)
                                If FcSeg.Length2D > 0 Then
                                    If SegmentList.Contains(SegCol, FcSeg.BegPnt, FcSeg.EndPnt) = False Then
                                        SegCol.Add(FcSeg)
                                    End If
                                End If


                            Next

                            Dim PntCol As New DBObjectCollection

                            For Each LnSeg As Segment In SegCol
                                ' Lines for region building are flattened to Z = 0 so that closed
                                ' loops are found from the plan network alone.
                                Dim PntA As New Point3d(LnSeg.BegPnt.X, LnSeg.BegPnt.Y, 0)
                                Dim PntB As New Point3d(LnSeg.EndPnt.X, LnSeg.EndPnt.Y, 0)
                                PntCol.Add(New Line(PntA, PntB))
                            Next

                            Try
                                ' Each closed loop in the flattened network becomes a region. Any
                                ' exception while building or converting the regions is reported
                                ' in a message box, and the Finally block still disposes the
                                ' temporary lines.
                                Dim RgnColl As DBObjectCollection = Region.CreateFromCurves(PntCol)

                                For Each RgnObj As Region In RgnColl
                                    If RgnObj Is Nothing Then
                                        Continue For
                                    Else
                                        Dim PlnRgn As DBObjectCollection = RgnObj.ToPolylines

                                        If PlnRgn.Count = 1 Then
                                            Using PlnLop As Polyline = PlnRgn(0)
                                                ' Only loops with three or four vertices can become
                                                ' a 3DFACE; larger loops are ignored.
                                                If Between(PlnLop.NumberOfVertices, 3, 4) Then
                                                    Dim FcPnts As New List(Of Point3d)
                                                    For I As Integer = 0 To PlnLop.NumberOfVertices - 1
                                                        Dim PlnPnt As Point2d = PlnLop.GetPoint2dAt(I)
                                                        ' Each loop corner is matched to the first collected
                                                        ' 3D point whose X, and then Y, are equal after
                                                        ' RoundTo with 4. The matched point brings back the
                                                        ' elevation that flattening removed.
                                                        For J As Integer = 0 To FacePoints.Count - 1
                                                            If RoundTo(FacePoints(J).X, 4) = RoundTo(PlnPnt.X, 4) Then
                                                                If RoundTo(FacePoints(J).Y, 4) = RoundTo(PlnPnt.Y, 4) Then
                                                                    FcPnts.Add(FacePoints(J))
                                                                    Exit For
                                                                End If
                                                            End If
                                                        Next
                                                    Next
                                                    ' A face always has four vertices, so a three-corner
                                                    ' loop repeats its first point as the fourth. If any
                                                    ' corner found no match, the count is wrong and no
                                                    ' face is made.
                                                    If FcPnts.Count = 3 Then FcPnts.Add(FcPnts(0))
                                                    If FcPnts.Count = 4 Then
                                                        Dim Fc As New Face
                                                        Fc.SetDatabaseDefaults()

                                                        For I As Integer = 0 To 3
                                                            Fc.SetVertexAt(I, FcPnts(I))
                                                        Next

                                                        TxBlkTblRec.AppendEntity(Fc)
                                                        CmdTrans.AddNewlyCreatedDBObject(Fc, True)

                                                        ' The count of faces built is reported after the
                                                        ' loop. When DELOBJ is positive, the source lines
                                                        ' are erased before that report.
                                                        FaceCount += 1
                                                    End If
                                                End If
                                            End Using
                                        End If
                                        ' The loop's polylines and region are not database
                                        ' objects, so each is disposed once it has been used.
                                        PlnRgn.Dispose()
                                        RgnObj.Dispose()
                                    End If
                                Next

                                ' The source lines are erased when DELOBJ is positive; zero or a
                                ' negative value keeps them.
                                If Core.Application.GetSystemVariable("DELOBJ") > 0 Then ObjectErase(ActDbs, FcColl)
                                EchoString(ActEdt, "DS> Restored (" & FaceCount & ") 3dFace Objects", True)

                            Catch ex As System.Exception
                                MsgBox("Error Building Region Collection", vbExclamation, "3dFace Reconstruct")
                            Finally
                                For Each LnSeg As Line In PntCol
                                    LnSeg.Dispose()
                                Next
                            End Try

                        Case Is = "STATS"
                            Dim TriList As New List(Of Triangle)

                            For Each FcObjId As ObjectId In FcColl
                                Dim Fc As Face = FcObjId.GetObject(OpenMode.ForRead)
                                ' A face with three distinct vertices gives one triangle. Any
                                ' other face is split along its 0-2 diagonal into (0,1,2) and
                                ' (0,2,3), so a quadrilateral counts as two triangles.
                                Dim FcPnts As List(Of Point3d) = SupExtFace.Points(Fc)
                                Dim FcVerts As List(Of Point3d) = UniquePoints(Fc)
                                If FcVerts.Count = 3 Then
                                    TriList.Add(New Triangle(FcVerts))
                                Else
                                    TriList.Add(New Triangle(FcPnts(0), FcPnts(1), FcPnts(2), 0))
                                    TriList.Add(New Triangle(FcPnts(0), FcPnts(2), FcPnts(3), 0))
                                End If
                            Next

                            ' TriangleList.Statistics reduces the triangles to name/value pairs,
                            ' which are shown in a grid through PromptOutput. The grid is disposed
                            ' afterwards.
                            Dim PropColl As Dictionary(Of String, String) = TriangleList.Statistics(TriList)

                            Using GridView As New DataGridView
                                FillFromDictionary(GridView, PropColl)
                                PromptOutput(GridView)
                            End Using

                        Case Is = "SUBDIVIDE"
                            Dim POpt1 As New PromptIntegerOptions(vbCrLf & "DS> Number of Divisions:")
                            ' Only positive division counts are accepted, and the default is 10.
                            POpt1.AllowZero = False
                            POpt1.AllowNegative = False
                            POpt1.DefaultValue = 10
                            Dim PRes1 As PromptIntegerResult = ActEdt.GetInteger(POpt1)
                            If PRes1.Status = PromptStatus.OK Then
                                For Each FcObjId As ObjectId In FcColl
                                    ' SubDivide returns new faces that are not yet in the
                                    ' database. Each gets database defaults before it is appended
                                    ' to model space, and the source faces are kept.
                                    Dim FcEnts As List(Of Face) = SubDivide(FcObjId.GetObject(OpenMode.ForRead), PRes1.Value)
                                    For Each FcEnt As Face In FcEnts
                                        FcEnt.SetDatabaseDefaults()
                                        TxBlkTblRec.AppendEntity(FcEnt)
                                        CmdTrans.AddNewlyCreatedDBObject(FcEnt, True)
                                    Next
                                Next
                            End If
                    End Select
                    ' The single commit covers whichever branch ran. If a branch throws before
                    ' this point, other than the error caught in Restore, the Using block disposes
                    ' the transaction and its changes are lost.
                    CmdTrans.Commit()
                End Using

            End If

        End If

    End Sub

End Module
