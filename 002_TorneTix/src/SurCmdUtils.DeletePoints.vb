' Thins the vertices of a Civil 3D TIN surface by one of two rules chosen at the command line, and
' deletes the rejected vertices inside a single transaction. Both branches follow the same path.
' They collect vertex locations, optionally only those inside a closed limit boundary, and build a
' list of points to remove. They then walk the surface vertices again, match each location against
' that list by XY with a binary search, delete the matches, rebuild the surface and commit. The
' Contour rule removes points whose elevation is not close to a multiple of an interval, and the
' Relative rule removes one point of each pair that lies close together both horizontally and
' vertically. Prompt defaults are read from, and saved back to, registry values under C3DTools and
' the command name.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp

Partial Public Module SurCmdUtils

    ''' <summary>
    ''' Every prompt ends the command on cancel before any transaction starts, so a cancelled run
    ''' leaves the surface and the saved defaults untouched, except the option keyword, which is
    ''' saved as soon as it is chosen.
    ''' </summary>
    Public Sub DeletePoints()

        SetCommandHelp(ActEdt, "")
        Dim CmdNam As String = "SurDelPts"

        EchoString(ActEdt, "DS> Important Notice:", True)
        EchoString(ActEdt, "DS> These tools can be time consuming depending on the size of the surface.", True)
        EchoString(ActEdt, "DS> You may wish to open the drawing in another session before processing.", True)

        Dim optTin As New PromptEntityOptions("" & vbLf & "DS> Select TinSurface: ")
        optTin.SetRejectMessage("" & vbLf & "DS> Selection Error !")
        optTin.AddAllowedClass(GetType(TinSurface), True)
        Dim resTin As PromptEntityResult = ActEdt.GetEntity(optTin)
        If resTin.Status <> PromptStatus.OK Then Exit Sub

        Dim pnt3dLimit As New List(Of Point3d)
        Dim optLim As New PromptEntityOptions("" & vbLf & "DS> Optional Limit Boundary Object: ")
        ' Pressing Enter with no selection is accepted here and leaves pnt3dLimit empty, so every
        ' vertex of the surface is processed.
        optLim.AllowNone = True
        Dim resLim As PromptEntityResult = ActEdt.GetEntity(optLim)
        If resLim.Status = PromptStatus.OK Then
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ent As Entity = resLim.ObjectId.GetObject(OpenMode.ForRead)
                Dim pnt3d As List(Of Point3d) = Points(ent, 0)
                ' An object whose points enclose no area, such as a single line, gives zero and is
                ' ignored, so the whole surface is used; Abs makes the test independent of the
                ' sign of the area.
                If Math.Abs(Area(pnt3d)) > 0 Then pnt3dLimit = pnt3d
                Trans.Commit()
            End Using
        End If

        Dim optKey As New PromptKeywordOptions("" & vbLf & "DS> Option:")
        optKey.Keywords.Add("Contour")
        optKey.Keywords.Add("Relative")
        ' The last chosen option becomes the default, falling back to Relative when nothing has
        ' been saved yet.
        optKey.Keywords.Default = RegGetValue("C3DTools", CmdNam, "KeyOpt", "Relative")
        Dim resKey As PromptResult = ActEdt.GetKeywords(optKey)
        If resKey.Status <> PromptStatus.OK Then Exit Sub

        RegPutValue("C3DTools", CmdNam, "KeyOpt", resKey.StringResult)

        Select Case resKey.StringResult

            Case "Contour"

                Dim optDubInt As New PromptDoubleOptions(vbCrLf & "DS> Interval:")
                optDubInt.DefaultValue = RegGetValue("C3DTools", CmdNam, "IntVal", 0.1)
                optDubInt.AllowNegative = False
                Dim resDubInt As PromptDoubleResult = ActEdt.GetDouble(optDubInt)
                If resDubInt.Status <> PromptStatus.OK Then Exit Sub

                Dim optDisTol As New PromptDistanceOptions(vbCrLf & "DS> Tolerance:")
                optDisTol.DefaultValue = RegGetValue("C3DTools", CmdNam, "TolVal", 0.01)
                optDisTol.AllowNegative = False
                Dim resDisTol As PromptDoubleResult = ActEdt.GetDistance(optDisTol)
                If resDisTol.Status <> PromptStatus.OK Then Exit Sub

                ' Timing starts after the last prompt, so the reported seconds cover only the
                ' processing and not the user's answers.
                Dim dateTim As Date = Now

                Using trx As Transaction = ActDbs.TransactionManager.StartTransaction

                    ' The surface is opened for write because this same transaction deletes
                    ' vertices and rebuilds it.
                    Dim tin As TinSurface = resTin.ObjectId.GetObject(OpenMode.ForWrite)

                    EchoString(ActEdt, "DS> Collecting Points ... ", False)
                    GenSystem.DoEvents()

                    Dim pnt3d As New List(Of Point3d)
                    If pnt3dLimit.Count > 0 Then
                        ' The extents of the boundary are computed once and passed to every
                        ' point-in-polygon test instead of being recomputed per vertex.
                        Dim ext3d As Extents3d = Extents(pnt3dLimit)
                        For Each vtx As TinSurfaceVertex In tin.Vertices
                            If PntInPoly(vtx.Location, ext3d, pnt3dLimit, False) Then
                                pnt3d.Add(vtx.Location)
                            End If
                        Next
                    Else
                        For Each vtx As TinSurfaceVertex In tin.Vertices
                            pnt3d.Add(vtx.Location)
                        Next
                    End If
                    EchoString(ActEdt, "DS> Collecting Points (" & pnt3d.Count & "), Done.", True)
                    GenSystem.DoEvents()

                    'Select Points outside of Contour Intervals ...

                    Dim spcInt As Double = resDubInt.Value
                    Dim spcTol As Double = resDisTol.Value

                    Dim pnt3dDel As New List(Of Point3d)

                    ' cntInt is the last index, so i / cntInt runs from 0 to 1 and the percentage
                    ' runs from 0 to 100.
                    Dim cntInt As Integer = pnt3d.Count - 1
                    ' The meter has 100 steps and is bumped only when the whole percentage
                    ' changes, so a surface of many thousands of points costs about 100 bumps and
                    ' DoEvents calls rather than one per point.
                    ProgressInit(ActEdt, "Evaluating:", 100)
                    Dim perCet As Integer
                    Dim perCur As Integer = 0
                    For i As Integer = 0 To cntInt
                        Dim pt3d As Point3d = pnt3d.Item(i)
                        ' Int floors the quotient, so modVal is first the height above the interval
                        ' step below, then the nearer of that and the distance to the step
                        ' above. For example, Z 10.25 with interval 0.5 gives 20.5,
                        ' floored to 20, so modVal is 0.25 and the point is deleted at
                        ' tolerance 0.01. Z 10.005 gives modVal 0.005 and is kept.
                        Dim modVal As Double = Math.Abs(pt3d.Z - Int(pt3d.Z / spcInt) * spcInt)
                        modVal = Math.Min(modVal, spcInt - modVal)
                        If modVal > spcTol Then pnt3dDel.Add(pt3d)
                        perCet = CInt((i / cntInt) * 100)
                        If perCet <> perCur Then
                            ProgressBump(ActEdt)
                            perCur = perCet
                            GenSystem.DoEvents()
                        End If
                    Next
                    ProgressStop(ActEdt)

                    If pnt3dDel.Count > 0 Then

                        EchoString(ActEdt, "DS> Deleting (" & pnt3dDel.Count & ") Points ... ", False)
                        GenSystem.DoEvents()

                        ' Here the meter is sized to the vertex count and bumped once per vertex.
                        ProgressInit(ActEdt, "Searching:", tin.Vertices.Count)
                        ' BinarySearch gives valid answers only on a list sorted in the same order
                        ' its comparer uses, so Point3dByXY and Compare3dByXY must agree; a
                        ' non-negative result means a match was found.
                        pnt3dDel.Sort(AddressOf Point3dByXY)
                        Dim vtxDel As New List(Of TinSurfaceVertex)
                        ' Vertices are gathered into vtxDel first and deleted in one call
                        ' afterwards, so tin.Vertices is not changed while it is being enumerated.
                        For Each vtx As TinSurfaceVertex In tin.Vertices
                            Dim pt3d As Point3d = vtx.Location
                            If pnt3dDel.BinarySearch(pt3d, New Compare3dByXY) > -1 Then vtxDel.Add(vtx)
                            ProgressBump(ActEdt)
                        Next
                        ProgressStop(ActEdt)

                        tin.DeleteVertices(vtxDel)
                        ' The surface is rebuilt after deletion, and its snapshot too when one
                        ' exists, so its triangles reflect the reduced vertex set before the
                        ' commit.
                        tin.Rebuild()
                        If tin.HasSnapshot Then tin.RebuildSnapshot()

                        EchoString(ActEdt, "DS> Deleting (" & pnt3dDel.Count & ") Points, Done.", True)
                        GenSystem.DoEvents()

                    Else
                        EchoString(ActEdt, "DS> No Qualifying Points Found !!!", True)
                        GenSystem.DoEvents()
                    End If

                    EchoString(ActEdt, "DS> Committing Transaction ... ", False)
                    GenSystem.DoEvents()

                    trx.Commit()
                    ' The total is elapsed wall time since dateTim, formatted to three decimals.
                    EchoString(ActEdt, "DS> Committing Transaction ... " & Now.Subtract(dateTim).TotalSeconds.ToString("0.000 Seconds"), True)
                    GenSystem.DoEvents()

                End Using

                ' The interval and tolerance are saved only after the transaction completes, and
                ' they become the defaults of the next run.
                RegPutValue("C3DTools", CmdNam, "IntVal", resDubInt.Value)
                RegPutValue("C3DTools", CmdNam, "TolVal", resDisTol.Value)

                ' Regen redraws the drawing so the rebuilt surface is displayed.
                ActEdt.Regen()

            Case "Relative"

                Dim optDisHor As New PromptDistanceOptions(vbCrLf & "DS> Horizontal Tolerance:")
                optDisHor.DefaultValue = RegGetValue("C3DTools", CmdNam, "HorDis", 0.1)
                optDisHor.AllowNegative = False
                Dim resDisHor As PromptDoubleResult = ActEdt.GetDistance(optDisHor)
                If resDisHor.Status <> PromptStatus.OK Then Exit Sub

                Dim optDisVer As New PromptDistanceOptions(vbCrLf & "DS> Vertical Tolerance:")
                optDisVer.DefaultValue = RegGetValue("C3DTools", CmdNam, "VerDis", 0.6)
                optDisVer.AllowNegative = False
                Dim resDisVer As PromptDoubleResult = ActEdt.GetDistance(optDisVer)
                If resDisVer.Status <> PromptStatus.OK Then Exit Sub

                Dim optKeyPnt As New PromptKeywordOptions("" & vbLf & "DS> Retain Point:")
                optKeyPnt.Keywords.Add("High")
                optKeyPnt.Keywords.Add("Low")
                optKeyPnt.Keywords.Default = RegGetValue("C3DTools", CmdNam, "RetPnt", "Low")
                Dim resKeyPnt As PromptResult = ActEdt.GetKeywords(optKeyPnt)
                If resKeyPnt.Status <> PromptStatus.OK Then Exit Sub

                Dim dateTim As Date = Now
                ' A value of -1 keeps the lower point of a close pair and +1 keeps the higher; the
                ' sign is checked against dltZ further down.
                Dim intKeyPnt As Integer = IIf(resKeyPnt.StringResult = "Low", -1, +1)

                Using trx As Transaction = ActDbs.TransactionManager.StartTransaction

                    Dim tin As TinSurface = resTin.ObjectId.GetObject(OpenMode.ForWrite)

                    EchoString(ActEdt, "DS> Collecting Points ... ", False)
                    GenSystem.DoEvents()

                    Dim pnt3d As New List(Of Point3d)
                    If pnt3dLimit.Count > 0 Then
                        Dim ext3d As Extents3d = Extents(pnt3dLimit)
                        For Each vtx As TinSurfaceVertex In tin.Vertices
                            If PntInPoly(vtx.Location, ext3d, pnt3dLimit, False) Then
                                pnt3d.Add(vtx.Location)
                            End If
                        Next
                    Else
                        For Each vtx As TinSurfaceVertex In tin.Vertices
                            pnt3d.Add(vtx.Location)
                        Next
                    End If
                    EchoString(ActEdt, "DS> Collecting Points (" & pnt3d.Count & "), Done.", True)
                    GenSystem.DoEvents()

                    Dim lstDel As New List(Of Integer)
                    Dim pnt3dDel As New List(Of Point3d)

                    Dim cntInt As Integer = pnt3d.Count - 1
                    ProgressInit(ActEdt, "Evaluating:", 100)
                    Dim perCet As Integer
                    Dim perCur As Integer = 0
                    ' The window searches below rely on Z falling as the index rises after this
                    ' sort and reverse, so that all points within the vertical tolerance of
                    ' pnt3d(i) sit in one contiguous index range.
                    pnt3d.Sort(AddressOf Point3dByZ)
                    pnt3d.Reverse()

                    For i As Integer = 0 To cntInt

                        If Not lstDel.Contains(i) Then

                            'Determine index range which meets the vertical tolerance criteria ...

                            Dim isn As Integer = 0
                            Dim ied As Integer = cntInt
                            ' Walking back toward higher points, isn becomes the first index whose
                            ' Z differs from pnt3d(i) by more than the vertical tolerance; when
                            ' none is found it stays 0.
                            If i > 1 Then
                                For j As Integer = i - 1 To 0 Step -1
                                    If Math.Abs(pnt3d(i).Z - pnt3d(j).Z) > resDisVer.Value Then
                                        isn = j
                                        Exit For
                                    End If
                                Next
                            End If
                            ' Walking forward toward lower points, ied becomes the first index
                            ' whose Z lies more than the vertical tolerance below pnt3d(i); when
                            ' none is found it stays the last index. For example, with Z values
                            ' 12, 10.3, 10.0 and 9.0 and a tolerance of 0.6, i = 1 gives ied = 3.
                            If i < cntInt Then
                                For j As Integer = i + 1 To cntInt
                                    If pnt3d(i).Z - pnt3d(j).Z > resDisVer.Value Then
                                        ied = j
                                        Exit For
                                    End If
                                Next
                            End If

                            'Loop through collection to identify duplicate points ...

                            For j As Integer = isn To ied
                                If Not i.Equals(j) AndAlso Not lstDel.Contains(i) Then

                                    'First, test validity of vertical tolerance ...

                                    Dim dltZ As Double = pnt3d(i).Z - pnt3d(j).Z

                                    ' The window includes its bounding indices, which lie outside
                                    ' the vertical tolerance, so each candidate is tested again
                                    ' here.
                                    If Math.Abs(dltZ) <= resDisVer.Value Then

                                        'Seconde, test validity of horizontal tolerance ...

                                        Dim delX As Double = pnt3d(i).X - pnt3d(j).X
                                        Dim delY As Double = pnt3d(i).Y - pnt3d(j).Y

                                        ' Only pnt3d(i) is ever queued, and only when it is the
                                        ' point to drop. With Low retained it goes when it is
                                        ' higher than its neighbour, with High retained it goes
                                        ' when it is lower, and when both share the same Z neither
                                        ' goes. For example, A at (0, 0, 10.3) and B at (0.05, 0,
                                        ' 10.0) with tolerances 0.1 and 0.6 pass both tests;
                                        ' retaining Low, A is queued when i is A, and B is kept. A
                                        ' point near several others can be queued more than once.
                                        If Math.Sqrt(delY * delY + delX * delX) <= resDisHor.Value Then

                                            'Passed both tests, add duplicate point to removals ...

                                            If intKeyPnt = -1 And dltZ > 0 Then
                                                pnt3dDel.Add(pnt3d(i))
                                            ElseIf intKeyPnt = 1 And dltZ < 0 Then
                                                pnt3dDel.Add(pnt3d(i))
                                            End If
                                        End If

                                    End If
                                End If
                            Next

                            'Provide progress to user ...

                            perCet = CInt((i / cntInt) * 100)
                            If perCet <> perCur Then
                                ProgressBump(ActEdt)
                                perCur = perCet
                                GenSystem.DoEvents()
                            End If

                        End If

                    Next
                    ProgressStop(ActEdt)

                    If pnt3dDel.Count > 0 Then

                        EchoString(ActEdt, "DS> Deleting (" & pnt3dDel.Count & ") Points ... ", False)
                        GenSystem.DoEvents()

                        ' The deletion list is sorted by XY for the per-vertex binary search, as
                        ' in the Contour branch, but this search shows no progress meter.
                        pnt3dDel.Sort(AddressOf Point3dByXY)
                        Dim vtxDel As New List(Of TinSurfaceVertex)
                        For Each vtx As TinSurfaceVertex In tin.Vertices
                            Dim pt3d As Point3d = vtx.Location
                            If pnt3dDel.BinarySearch(pt3d, New Compare3dByXY) > -1 Then vtxDel.Add(vtx)
                        Next
                        tin.DeleteVertices(vtxDel)
                        tin.Rebuild()
                        If tin.HasSnapshot Then tin.RebuildSnapshot()

                        EchoString(ActEdt, "DS> Deleting (" & pnt3dDel.Count & ") Points, Done.", True)
                        GenSystem.DoEvents()

                    Else
                        EchoString(ActEdt, "DS> No Qualifying Points Found !!!", True)
                        GenSystem.DoEvents()
                    End If

                    EchoString(ActEdt, "DS> Committing Transaction ... ", False)
                    GenSystem.DoEvents()

                    trx.Commit()
                    EchoString(ActEdt, "DS> Committing Transaction ... " & Now.Subtract(dateTim).TotalSeconds.ToString("0.000 Seconds"), True)
                    GenSystem.DoEvents()

                End Using

                ' The retain choice and both tolerances are saved only after a completed run.
                RegPutValue("C3DTools", CmdNam, "RetPnt", resKeyPnt.StringResult)
                RegPutValue("C3DTools", CmdNam, "HorDis", resDisHor.Value)
                RegPutValue("C3DTools", CmdNam, "VerDis", resDisVer.Value)

                ActEdt.Regen()

        End Select
    End Sub

End Module
