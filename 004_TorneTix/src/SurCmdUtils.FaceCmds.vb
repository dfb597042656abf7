' Runs one interactive command that applies a chosen operation to 3D faces picked in the drawing,
' or rebuilds faces from picked lines. The user first picks an option keyword; the choice is
' written back to the registry and becomes the next default, and it also decides whether the
' selection is filtered to LINE or 3DFACE entities. Every option then runs inside a single
' transaction on the active database, which is committed once after the chosen branch finishes and
' disposed in every case. Most branches prompt for one more value, then change, add or erase
' entities through the shared helper modules, which do the geometry work.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Collections.Generic
Imports DotNetSupp
Imports System.Windows.Forms


Partial Public Module SurCmdUtils

    ''' <summary>
    ''' Returns quietly if the option prompt or the selection is cancelled; no transaction is
    ''' started in that case, so nothing in the drawing changes.
    ''' </summary>
    Public Sub FaceCmds()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' The capital letters in each keyword are the shortcut the user can type, e.g. G for
        ' edGes, X for eXplode and V for subdiVide.
        Dim pro As New PromptKeywordOptions(vbCrLf & "DS> Option:")
        pro.Keywords.Add("Boundaries")
        pro.Keywords.Add("Direction")
        pro.Keywords.Add("edGes")
        pro.Keywords.Add("Elevation")
        pro.Keywords.Add("eXplode")
        pro.Keywords.Add("Location")
        pro.Keywords.Add("Normals")
        pro.Keywords.Add("Offsets")
        pro.Keywords.Add("Point")
        pro.Keywords.Add("Restore")
        pro.Keywords.Add("Stats")
        pro.Keywords.Add("subdiVide")

        ' The option chosen last time, read from the same registry value that is written below,
        ' becomes the default, so pressing Enter repeats it.
        pro.Keywords.Default = GenRegistry.RegGetValue("C3DTools", "SurFacCmd", "PrcOpt", "Stats")

        Dim res As PromptResult = SupExtEditor.ActEdt.GetKeywords(pro)

        ' A typed keyword returns Keyword, while accepting the default with Enter returns OK, so
        ' both count as a valid choice.
        If res.Status = PromptStatus.OK Or res.Status = PromptStatus.Keyword Then

            ' The choice is stored before the selection prompt, so it is remembered even if the
            ' user then cancels the selection.
            GenRegistry.RegPutValue("C3DTools", "SurFacCmd", "PrcOpt", res.StringResult)

            Dim flt(0) As TypedValue
            ' Restore rebuilds faces from lines, so it is the only option whose selection is
            ' filtered to LINE; every other option selects 3DFACE entities. The comparison is done
            ' in upper case, so the keyword's mixed casing does not matter.
            Dim sTyp As String = IIf(res.StringResult.ToUpper = "RESTORE", "LINE", "3DFACE")
            flt.SetValue(New TypedValue(DxfCode.Start, sTyp), 0)
            Dim sf As New SelectionFilter(flt)
            Dim psr As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(sf)

            If psr.Status = PromptStatus.OK Then

                ' The ids are copied into a list because the erase helpers used by Explode and
                ' Restore take a list.
                Dim oLst As New List(Of ObjectId)(psr.Value.GetObjectIds)

                Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
                ' ObjectId.GetObject opens objects in the top transaction, so every face or line
                ' opened by id below belongs to this transaction and is committed or rolled back
                ' with it.
                Dim tr As Transaction = db.TransactionManager.StartTransaction

                Try

                    ' Normals, Offsets, Restore and Subdivide append to this model space record,
                    ' while Boundaries and Explode append through the editor helper's space
                    ' instead.
                    Dim bt As BlockTable = db.BlockTableId.GetObject(OpenMode.ForWrite)
                    Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    ' The keyword is compared in upper case, so each Case label is the keyword in
                    ' capitals.
                    Select Case res.StringResult.ToUpper

                        Case "BOUNDARIES"

                            Dim prvLoadTime As Date = Now
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Dissolving Faces, Forming Polylines ... ", False)
                            ' Lets the echoed message be drawn before the loop, which may take a
                            ' while on large selections.
                            GenSystem.DoEvents()

                            Dim dbc As New DBObjectCollection
                            For Each oId As ObjectId In oLst
                                Dim f As Face = oId.GetObject(OpenMode.ForRead)
                                ' The corners are de-duplicated first, so a triangle face whose
                                ' fourth vertex repeats its third becomes a three-vertex polyline
                                ' instead of a four-vertex one with a zero-length side.
                                Dim oPts As List(Of Point3d) = SupExtFace.UniquePoints(f)

                                Dim pl As New Polyline(oPts.Count)
                                For i As Int32 = 0 To oPts.Count - 1
                                    ' Z is dropped here, so the boundary is worked out in plan
                                    ' only.
                                    pl.AddVertexAt(i, SupExtPoint3d.To2D(oPts(i)), 0, 0, 0)
                                Next
                                pl.Closed = True

                                ' A face with no plan area, such as a vertical face or one whose
                                ' corners are collinear in plan, is left out, so only faces that
                                ' cover plan area take part in the region step.
                                If pl.Area > 0 Then dbc.Add(pl)

                            Next

                            ' Each closed polyline in the collection gives one region.
                            Dim rgc As DBObjectCollection = Region.CreateFromCurves(dbc)
                            ' The first region gathers the union; the Using block disposes it once
                            ' its outline has been copied out as polylines.
                            Using r As Region = rgc.Item(0)

                                For i As Int32 = 1 To rgc.Count - 1
                                    ' Uniting moves the other region's area into r and leaves the
                                    ' other region empty, so it is disposed right after, since it
                                    ' was never added to the database.
                                    r.BooleanOperation(BooleanOperationType.BoolUnite, rgc.Item(i))
                                    rgc.Item(i).Dispose()
                                Next

                                ' The outline of the united area is turned into polylines, and
                                ' each one is added to the drawing and to the transaction.
                                For Each o As DBObject In SupExtRegion.ToPolylines(r)
                                    SupExtEditor.ActSpc.AppendEntity(o)
                                    tr.AddNewlyCreatedDBObject(o, True)
                                Next

                            End Using

                            ' The temporary face polylines were never added to the database, so
                            ' they have to be disposed here.
                            For Each o As DBObject In dbc
                                o.Dispose()
                            Next

                            ' Reports the elapsed time with four decimals, e.g. a run of 1.25
                            ' seconds prints as 1.2500 Seconds.
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Dissolving Faces, Forming Polylines ... " & Now.Subtract(prvLoadTime).TotalSeconds.ToString("0.0000 Seconds"), True)
                            GenSystem.DoEvents()

                        Case "DIRECTION"

                            Dim pro1 As New PromptKeywordOptions(vbCrLf & "DS> Set Direction ")
                            pro1.Keywords.Add("clockWise")
                            pro1.Keywords.Add("Counterclockwise")
                            pro1.Keywords.Default = "Counterclockwise"

                            Dim res1 As PromptResult = SupExtEditor.ActEdt.GetKeywords(pro1)

                            If res1.Status = PromptStatus.OK Or res1.Status = PromptStatus.Keyword Then

                                ' Only the exact keyword clockWise gives true, so accepting the
                                ' default Counterclockwise with Enter asks for counterclockwise
                                ' faces.
                                Dim isCW As Boolean = IIf(res1.StringResult = "clockWise", True, False)

                                For Each oId As ObjectId In oLst
                                    Dim f As Face = oId.GetObject(OpenMode.ForRead)
                                    ' Only faces whose winding differs from the one asked for are
                                    ' upgraded to write and reversed; faces already in the right
                                    ' direction stay opened for read and are left unchanged.
                                    If SupExtFace.IsClockwise(f) <> isCW Then
                                        f.UpgradeOpen()
                                        SupExtFace.Reverse(f)
                                    End If
                                Next

                            End If

                        ' All three sub-options act on every 3DFACE in the drawing through
                        ' SelectAll, not on the faces picked at the start.
                        Case "EDGES"

                            Dim pro1 As New PromptKeywordOptions(vbCrLf & "DS> SubOption:")
                            pro1.Keywords.Add("Display")
                            pro1.Keywords.Add("oN")
                            pro1.Keywords.Add("Off")
                            pro1.Keywords.Default = "Display"

                            Dim res1 As PromptResult = SupExtEditor.ActEdt.GetKeywords(pro1)

                            If res1.Status = PromptStatus.OK Then

                                Select Case res1.StringResult.ToUpper

                                    Case "DISPLAY"

                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Displaying All Faces ... ", False)

                                        Dim flt1() As TypedValue = {New TypedValue(DxfCode.Start, "3DFACE")}
                                        Dim sf1 As New SelectionFilter(flt1)
                                        Dim psr1 As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(sf1)

                                        If psr1.Status = PromptStatus.OK Then
                                            Dim oIds As ObjectId() = psr1.Value.GetObjectIds
                                            For Each oId As ObjectId In oIds
                                                Dim f As Face = tr.GetObject(oId, OpenMode.ForRead)
                                                ' DrawVector only draws temporary graphics in color
                                                ' 7, so nothing is stored in the drawing and the
                                                ' lines go away on the next regen. All four sides
                                                ' are drawn whatever their visibility flags are; on
                                                ' a triangle face the side from the third to the
                                                ' fourth vertex has zero length.
                                                SupExtEditor.ActEdt.DrawVector(f.GetVertexAt(0), f.GetVertexAt(1), 7, False)
                                                SupExtEditor.ActEdt.DrawVector(f.GetVertexAt(1), f.GetVertexAt(2), 7, False)
                                                SupExtEditor.ActEdt.DrawVector(f.GetVertexAt(2), f.GetVertexAt(3), 7, False)
                                                SupExtEditor.ActEdt.DrawVector(f.GetVertexAt(3), f.GetVertexAt(0), 7, False)
                                            Next
                                        End If

                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Displaying All Faces ... " & "Done.", True)

                                    Case "ON"

                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Turning On All Face Edges ... ", False)

                                        Dim flt1() As TypedValue = {New TypedValue(DxfCode.Start, "3DFACE")}
                                        Dim sf1 As New SelectionFilter(flt1)
                                        Dim psr1 As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(sf1)

                                        If psr1.Status = PromptStatus.OK Then
                                            Dim oIds As ObjectId() = psr1.Value.GetObjectIds
                                            For Each oId As ObjectId In oIds
                                                Dim f As Face = tr.GetObject(oId, OpenMode.ForWrite)
                                                ' Edge indices 0 to 3 cover all four sides of each
                                                ' face.
                                                For i As Int16 = 0 To 3
                                                    f.MakeEdgeVisibleAt(i)
                                                Next
                                            Next
                                        End If

                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Turning On All Face Edges ... " & "Done.", True)

                                    Case "OFF"

                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Turning Off All Face Edges ... ", False)

                                        Dim flt1() As TypedValue = {New TypedValue(DxfCode.Start, "3DFACE")}
                                        Dim sf1 As New SelectionFilter(flt1)
                                        Dim psr1 As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(sf1)

                                        If psr1.Status = PromptStatus.OK Then
                                            Dim oIds As ObjectId() = psr1.Value.GetObjectIds
                                            For Each oId As ObjectId In oIds
                                                Dim f As Face = tr.GetObject(oId, OpenMode.ForWrite)
                                                ' Hiding every edge leaves the faces in the drawing
                                                ' but with no visible edges; the Display sub-option
                                                ' can still show where they are.
                                                For i As Int16 = 0 To 3
                                                    f.MakeEdgeInvisibleAt(i)
                                                Next
                                            Next
                                        End If

                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Turning Off All Face Edges ... " & "Done.", True)

                                End Select

                            End If

                        Case "ELEVATION"

                            Dim pro1 As New PromptKeywordOptions(vbCrLf & "DS> SubOption:")
                            pro1.Keywords.Add("Flatten")
                            pro1.Keywords.Add("Elevate")
                            pro1.Keywords.Default = "Flatten"

                            Dim res1 As PromptResult = SupExtEditor.ActEdt.GetKeywords(pro1)

                            If res1.Status = PromptStatus.OK Then

                                Dim sPrmt As String = ""
                                ' Flatten asks for an absolute elevation, while Elevate asks for a
                                ' signed vertical difference to add to the current heights.
                                If res1.StringResult = "Flatten" Then
                                    sPrmt = "DS> Flatten Elevation:"
                                Else
                                    sPrmt = "DS> Vertical Difference:"
                                End If
                                Dim pdo As New PromptDoubleOptions(vbCrLf & sPrmt)
                                pdo.DefaultValue = 0
                                Dim pdr As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pdo)


                                If pdr.Status = PromptStatus.OK Then

                                    If res1.StringResult = "Flatten" Then

                                        For Each oid As ObjectId In oLst
                                            Dim f As Face = oid.GetObject(OpenMode.ForWrite)
                                            ' The entered elevation is passed to the flatten
                                            ' helper for each selected face, which is opened for
                                            ' write first.
                                            SupExtFace.Flatten(f, pdr.Value)
                                        Next

                                    Else

                                        ' A zero difference would move nothing, so the faces are
                                        ' not touched; e.g. 2.5 raises every vertex of every face
                                        ' by 2.5 units and -2.5 lowers them.
                                        If Not pdr.Value.Equals(0) Then

                                            Dim v As New Vector3d(0, 0, pdr.Value)
                                            For Each oid As ObjectId In oLst
                                                Dim f As Face = oid.GetObject(OpenMode.ForWrite)
                                                f.TransformBy(Matrix3d.Displacement(v))
                                            Next

                                        End If

                                    End If

                                End If

                            End If

                        Case "EXPLODE"

                            Dim lst As New List(Of Segment)
                            For Each oid As ObjectId In oLst

                                Dim f As Face = oid.GetObject(OpenMode.ForWrite)
                                For i As Int32 = 0 To 3
                                    Dim uPos As Int32 = i
                                    ' The end index wraps back to 0 after the last vertex, giving
                                    ' the four sides 0-1, 1-2, 2-3 and 3-0.
                                    Dim uNdx As Int32 = IIf(i < 3, i + 1, 0)
                                    Dim s As New Segment(f.GetVertexAt(uPos), f.GetVertexAt(uNdx))
                                    ' Sides with no plan length, such as the repeated corner of a
                                    ' triangle face or a vertical side, are skipped, and a side
                                    ' already listed with the same end points is not added again,
                                    ' so an edge shared by two faces becomes one line.
                                    If s.Length2D > 0 Then If Not SegmentList.Contains(lst, s.BegPnt, s.EndPnt) Then lst.Add(s)
                                Next
                            Next

                            For Each s As Segment In lst
                                ' The lines keep the faces' full 3D coordinates; only the
                                ' duplicate test works in plan.
                                Dim dbo As New Line(s.BegPnt, s.EndPnt)
                                SupExtEditor.ActSpc.AppendEntity(dbo)
                                tr.AddNewlyCreatedDBObject(dbo, True)
                            Next

                            ' The source faces are erased only after all the new lines have been
                            ' added.
                            SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, oLst)

                        Case "LOCATION"

                            Dim toContinue As Boolean = False
                            ' Keeps asking for points until the point prompt returns anything
                            ' other than OK, such as a cancel or an empty response.
                            While toContinue = False

                                Dim ppo As New PromptPointOptions(vbLf & "DS> Pick Point:")
                                Dim ppr As PromptPointResult = SupExtEditor.ActEdt.GetPoint(ppo)
                                If ppr.Status = PromptStatus.OK Then

                                    For Each oid As ObjectId In oLst
                                        Dim f As Face = oid.GetObject(OpenMode.ForWrite)
                                        Dim uPts As Generic.List(Of Point3d) = SupExtFace.UniquePoints(f)
                                        ' The corners are de-duplicated and tested in plan, and
                                        ' the first face that encloses the picked point supplies
                                        ' the elevation.
                                        If SupExtPoint3d.Encloses(uPts, ppr.Value) Then
                                            Dim t As New Triangle(uPts)
                                            ' Double.MinValue is treated as meaning no elevation
                                            ' was found, and no point is created in that case.
                                            Dim elev As Double = t.ElevationAt(ppr.Value)
                                            If elev > Double.MinValue Then

                                                Dim oPts As New List(Of SurveyPoint)
                                                Dim p1 As New SurveyPoint
                                                p1.Point = "<Auto>"
                                                ' Northing takes the drawing Y value and Easting the
                                                ' X value.
                                                p1.Northing = ppr.Value.Y
                                                p1.Easting = ppr.Value.X
                                                p1.Elevation = elev
                                                oPts.Add(p1)

                                                ' The returned collection is shorter than the list
                                                ' passed in when the point could not be added, which
                                                ' is reported as an error.
                                                If Points.Add(oPts, True, "").Count < oPts.Count Then
                                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Creating Point !!!", True)
                                                End If

                                            End If
                                            t = Nothing
                                            ' The search stops at the first enclosing face even
                                            ' when no elevation was found there, so overlapping
                                            ' faces further on in the list are never checked.
                                            Exit For
                                        End If
                                    Next
                                Else
                                    toContinue = True
                                End If

                            End While

                        Case "MERGE"
                            ' Merges Two Selected Faces Having a Common Side into a Single Face
                            If oLst.Count > 1 Then

                                Dim fa_Done As New Generic.List(Of ObjectId)
                                Dim fa_Remove As New Generic.List(Of ObjectId)

                                For Each oid_FaceA As ObjectId In oLst
                                    If Not fa_Done.Contains(oid_FaceA) AndAlso _
                                        Not fa_Remove.Contains(oid_FaceA) Then

                                        Dim fa_FaceA As Face = oid_FaceA.GetObject(OpenMode.ForWrite)
                                        Dim ptsA As Generic.List(Of Point3d) = SupExtFace.UniquePoints(fa_FaceA)
                                        If ptsA.Count = 3 Then

                                            For Each oid_FaceB As ObjectId In oLst
                                                If Not oid_FaceB.Equals(oid_FaceA) AndAlso _
                                                    Not fa_Done.Contains(oid_FaceB) AndAlso _
                                                    Not fa_Remove.Contains(oid_FaceB) Then

                                                    Dim fa_FaceB As Face = oid_FaceB.GetObject(OpenMode.ForWrite)
                                                    Dim ptsB As Generic.List(Of Point3d) = SupExtFace.UniquePoints(fa_FaceB)
                                                    If ptsB.Count = 3 Then

                                                        Dim commonA As Generic.List(Of Point3d) = SupExtPoint3d.Contains(ptsA, ptsB)

                                                        If commonA.Count = 2 Then

                                                            Dim FaceAreaSum As Double = Math.Abs(SupExtPoint3d.Area(ptsA)) + Math.Abs(SupExtPoint3d.Area(ptsB))
                                                            ptsB.Remove(commonA(0))
                                                            ptsB.Remove(commonA(1))

                                                            Dim _NewPts As New Generic.List(Of Point3d)
                                                            For P As Int32 = 1 To 3

                                                                _NewPts = New Generic.List(Of Point3d)(ptsA.ToArray)
                                                                _NewPts.Insert(P, ptsB(0))

                                                                Dim _NewArea As Double = Math.Abs(SupExtPoint3d.Area(_NewPts))
                                                                If GenDouble.FuzzEqual(_NewArea, FaceAreaSum, 0.0001) Then

                                                                    SupExtTransform.SetPoints(fa_FaceA.ObjectId, _NewPts, 1)
                                                                    fa_FaceA.ColorIndex = 1

                                                                    fa_Done.Add(oid_FaceA)
                                                                    fa_Remove.Add(oid_FaceB)

                                                                End If

                                                            Next

                                                        End If

                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If
                                Next

                                SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, fa_Remove)

                            Else

                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Merge requires two or more selected faces !!!", True)

                            End If


                        Case "NORMALS"

                            Dim pdo As New PromptDoubleOptions(vbCrLf & "DS> Vector Scale:")
                            ' The line length is the normal vector's length times this scale, and
                            ' a negative scale points the line the other way.
                            pdo.DefaultValue = 1
                            Dim pdr As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pdo)

                            If pdr.Status = PromptStatus.OK Then
                                For Each idf As ObjectId In oLst
                                    Dim f As Face = idf.GetObject(OpenMode.ForRead)
                                    ' Only triangle faces get a normal line; four-corner faces are
                                    ' skipped.
                                    If SupExtFace.IsTriangle(f) Then
                                        ' Using only releases the managed wrapper; once it is
                                        ' appended and added to the transaction, the line stays in
                                        ' the drawing when the transaction is committed.
                                        Using ln As New Line
                                            ln.SetDatabaseDefaults()
                                            Dim v As Vector3d = SupExtFace.Normal(f)
                                            v = v.MultiplyBy(pdr.Value)
                                            ln.StartPoint = SupExtFace.Centroid(f)
                                            ln.EndPoint = ln.StartPoint.Add(v)

                                            btr.AppendEntity(ln)
                                            tr.AddNewlyCreatedDBObject(ln, True)
                                        End Using
                                    End If
                                Next
                            End If

                        Case "OFFSETS"

                            Dim pdo As New PromptDoubleOptions(vbCrLf & "DS> Offset Distance:")
                            pdo.DefaultValue = 1
                            Dim pdr As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pdo)

                            If pdr.Status = PromptStatus.OK Then

                                For Each idf As ObjectId In oLst
                                    Dim f As Face = idf.GetObject(OpenMode.ForRead)
                                    If SupExtFace.IsTriangle(f) Then
                                        ' A copy of each triangle face is made, put on the current
                                        ' layer and set to ByLayer color (256), then moved along
                                        ' the face normal by the entered distance; the original
                                        ' face is kept.
                                        Using fc As Face = f.Clone
                                            fc.LayerId = SupExtDatabase.ActDbs.Clayer
                                            fc.ColorIndex = 256
                                            Dim v As Vector3d = SupExtFace.Normal(f)
                                            v = v.MultiplyBy(pdr.Value)
                                            fc.TransformBy(Matrix3d.Displacement(v))
                                            btr.AppendEntity(fc)
                                            tr.AddNewlyCreatedDBObject(fc, True)
                                        End Using
                                    End If
                                Next
                            End If

                        Case "POINT"

                            Dim ppo As New PromptPointOptions(vbLf & "DS> New Point:")
                            Dim ppr As PromptPointResult = SupExtEditor.ActEdt.GetPoint(ppo)

                            If ppr.Status = PromptStatus.OK Then

                                ' The radius is asked for from the picked point; a radius of zero
                                ' or less leaves every face unchanged.
                                Dim pRad As Double = SupExtEditor.GetRadius(SupExtEditor.ActEdt, ppr.Value)

                                If pRad > 0 Then

                                    For Each idf As ObjectId In oLst
                                        Dim f As Face = idf.GetObject(OpenMode.ForWrite)
                                        For i As Int32 = 0 To 3
                                            Dim pt As Point3d = f.GetVertexAt(i)
                                            ' Every vertex of every selected face that lies within
                                            ' the radius is moved onto the picked point, taking
                                            ' its Z as well, so faces close to the point are
                                            ' snapped together at it.
                                            If SupExtMath.Distance(pt, ppr.Value, False) <= pRad Then f.SetVertexAt(i, ppr.Value)
                                        Next
                                    Next

                                End If

                            End If


                        Case "RESTORE"

                            Dim nSeg As Int32 = 0
                            Dim lns As New List(Of Segment)
                            ' This list keeps the distinct 3D end points of the picked lines, so
                            ' that heights can be recovered after the regions are built flat.
                            Dim rPtLst As New Generic.List(Of Point3d)
                            For Each idL As ObjectId In oLst
                                Dim l As Line = idL.GetObject(OpenMode.ForRead)
                                SupExtPoint3d.CheckAdd(rPtLst, l.StartPoint)
                                SupExtPoint3d.CheckAdd(rPtLst, l.EndPoint)
                                Dim s As New Segment(l.StartPoint, l.EndPoint)
                                ' Zero-length lines in plan and duplicate segments are left out,
                                ' so each edge is used only once when the loops are formed.
                                If s.Length2D > 0 Then If Not SegmentList.Contains(lns, s.BegPnt, s.EndPnt) Then lns.Add(s)
                            Next

                            Dim dbc As New DBObjectCollection
                            For Each s As Segment In lns
                                ' Region creation needs curves in one plane, so the segments are
                                ' copied down to Z = 0.
                                Dim ptB As Point3d = New Point3d(s.BegPnt.X, s.BegPnt.Y, 0)
                                Dim ptE As Point3d = New Point3d(s.EndPnt.X, s.EndPnt.Y, 0)
                                dbc.Add(New Line(ptB, ptE))
                            Next

                            Try
                                Dim rgc As DBObjectCollection = Region.CreateFromCurves(dbc)
                                For Each rg As Region In rgc
                                    If rg IsNot Nothing Then
                                        Dim plc As DBObjectCollection = SupExtRegion.ToPolylines(rg)
                                        ' Only a region that converts to exactly one polyline is
                                        ' used.
                                        If plc.Count = 1 Then
                                            Using pl As Polyline = plc(0)
                                                ' Only loops with 3 or 4 vertices are turned into
                                                ' faces; larger closed areas are skipped.
                                                If GenInteger.Between(pl.NumberOfVertices, 3, 4) Then

                                                    Dim lpts As New Generic.List(Of Point3d)

                                                    For i As Int32 = 0 To pl.NumberOfVertices - 1
                                                        Dim pt As Point2d = pl.GetPoint2dAt(i)
                                                        For k As Int32 = 0 To rPtLst.Count - 1
                                                            ' Each flat vertex is matched back to a stored 3D
                                                            ' end point by X and Y rounded to four decimals,
                                                            ' which gives back its Z; e.g. X values 100.00004
                                                            ' and 100.00001 both round to 100.0 and match. A
                                                            ' vertex with no match adds nothing, so the count
                                                            ' falls short and no face is made.
                                                            If GenDouble.RoundTo(rPtLst(k).X, 4) = GenDouble.RoundTo(pt.X, 4) Then
                                                                If GenDouble.RoundTo(rPtLst(k).Y, 4) = GenDouble.RoundTo(pt.Y, 4) Then
                                                                    lpts.Add(rPtLst(k))
                                                                    Exit For
                                                                End If
                                                            End If
                                                        Next
                                                    Next

                                                    ' A triangle gets its first corner repeated as the
                                                    ' fourth vertex, because a face always has four
                                                    ' vertices.
                                                    If lpts.Count = 3 Then lpts.Add(lpts(0))

                                                    If lpts.Count = 4 Then
                                                        Dim f As New Face
                                                        f.SetDatabaseDefaults()
                                                        For i As Int32 = 0 To 3
                                                            f.SetVertexAt(i, lpts(i))
                                                        Next
                                                        btr.AppendEntity(f)
                                                        tr.AddNewlyCreatedDBObject(f, True)
                                                        ' Counts the faces created so the total can be
                                                        ' reported once all regions have been processed.
                                                        nSeg += 1
                                                    End If

                                                End If
                                            End Using
                                        End If
                                        ' The polylines from the conversion were never added to
                                        ' the database, so the collection is disposed here.
                                        plc.Dispose()
                                    End If
                                    rg.Dispose()
                                Next

                                ' The source lines are erased when DELOBJ is positive, following the
                                ' drawing's own setting for deleting source objects.
                                If Core.Application.GetSystemVariable("DELOBJ") > 0 Then SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, oLst)
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Restored (" & CStr(nSeg) & ") 3dFace Objects", True)

                            Catch ex As System.Exception
                                ' Faces added before an exception stay in the transaction and are
                                ' still committed after the Select Case, because this Catch does
                                ' not rethrow.
                                MsgBox("Error Building Region Collection", MsgBoxStyle.Exclamation, "3dFace Reconstruct")
                            Finally
                                ' The flat lines were only used to build regions and were never
                                ' added to the database, so they are disposed whether or not the
                                ' region step succeeded.
                                For Each l As Line In dbc
                                    l.Dispose()
                                Next
                            End Try

                        Case "STATS"

                            Dim tLst As New Generic.List(Of Triangle)
                            For Each oid As ObjectId In oLst
                                Dim fa As Face = oid.GetObject(OpenMode.ForRead)
                                Dim vPts As Generic.List(Of Point3d) = SupExtFace.Points(fa)
                                Dim uPts As Generic.List(Of Point3d) = SupExtFace.UniquePoints(fa)
                                ' A face with three distinct corners gives one triangle; any other
                                ' face is split into two triangles along the diagonal from vertex
                                ' 0 to vertex 2.
                                If uPts.Count = 3 Then
                                    tLst.Add(New Triangle(uPts))
                                Else
                                    tLst.Add(New Triangle(vPts(0), vPts(1), vPts(2), 0))
                                    tLst.Add(New Triangle(vPts(0), vPts(2), vPts(3), 0))
                                End If
                            Next

                            ' The statistics come back as a dictionary and are shown to the user
                            ' through a data grid.
                            Dim d = TriangleList.Statistics(tLst)
                            ' The grid exists only to present the statistics and is disposed once
                            ' the output helper returns.
                            Using dGrid As New DataGridView()
                                SupExtDataGrid.FillFromDictionary(dGrid, d)
                                SupExtDataGrid.PromptOutput(dGrid)
                            End Using

                        Case "SUBDIVIDE"

                            Dim pio As New PromptIntegerOptions(vbCrLf & "DS> Number of Divisions:")
                            ' Zero and negative counts are refused by the prompt itself, so the
                            ' helper always receives a positive number of divisions, 10 by
                            ' default.
                            pio.AllowZero = False
                            pio.AllowNegative = False
                            pio.DefaultValue = 10
                            Dim pir As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(pio)

                            If pir.Status = PromptStatus.OK Then

                                For Each oid As ObjectId In oLst
                                    Dim f As Face = oid.GetObject(OpenMode.ForRead)
                                    ' The source face is only read; the new faces are added
                                    ' alongside it with the database defaults.
                                    Dim fLst As List(Of Face) = SupExtFace.SubDivide(f, pir.Value)
                                    For Each fa As Face In fLst
                                        fa.SetDatabaseDefaults()
                                        btr.AppendEntity(fa)
                                        tr.AddNewlyCreatedDBObject(fa, True)
                                    Next
                                Next

                            End If

                    End Select

                    ' This one commit saves the work of whichever branch ran, including any
                    ' partial results kept after a caught error.
                    tr.Commit()

                Finally
                    ' Disposing a transaction that was never committed rolls it back, so an
                    ' exception that escapes any branch undoes every change that branch made.
                    If tr IsNot Nothing Then tr.Dispose()
                End Try

            End If
        End If

    End Sub


End Module
