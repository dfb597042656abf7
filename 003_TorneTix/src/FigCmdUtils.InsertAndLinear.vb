Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Linq
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Civil3DTools


Partial Module FigCmdUtils
    ''' <summary>
    ''' Lets the user pick one figure, marks its vertices on screen, and then adds vertices through
    ''' one of four keyword options. The transient marks are cleared at the end whichever option
    ''' ran; only an abandoned figure pick exits before anything is drawn.
    ''' </summary>
    Sub Insert()
        '
        SupExtEditor.SetCommandHelp(ActEdt, "")
        '
        ' ===========================================================================
        ' Insert Points in Figures
        ' ===========================================================================
        Dim EdtPrpts As PromptEntityOptions
        Dim EdtRslts As PromptEntityResult
        Dim SetPrpts As PromptSelectionOptions
        Dim SetRslts As PromptSelectionResult
        Dim KeyPrpts As PromptKeywordOptions
        Dim KeyRslts As PromptResult
        Dim DstPrpts As PromptDistanceOptions
        Dim DstRslts As PromptDoubleResult
        Dim PntPrpts As PromptPointOptions
        Dim PntRslts As PromptPointResult
        Dim PntRplcmntRslts As PromptPointResult
        Dim FigType As String
        Dim Data As List(Of Vertex3d)
        Dim Vertices As List(Of Point3d)
        Dim Dist As Double
        '
        EdtPrpts = New PromptEntityOptions(vbLf & "DS> Select Figure:")
        EdtPrpts.SetRejectMessage(vbLf & "DS> Selection Error !")
        EdtPrpts.AddAllowedClass(GetType(Polyline), True)
        EdtPrpts.AddAllowedClass(GetType(Polyline2d), True)
        EdtPrpts.AddAllowedClass(GetType(Polyline3d), True)
        EdtPrpts.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.FeatureLine), True)
        EdtRslts = ActEdt.GetEntity(EdtPrpts)
        If EdtRslts.Status <> PromptStatus.OK Then Exit Sub
        '
        FigType = ""
        Using MyTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim MyEntity As Entity = EdtRslts.ObjectId.GetObject(OpenMode.ForRead)
            Data = GenFigures.GetData(MyEntity)
            Vertices = Vertex3dList.Points(Data)

            ' The pointer sits on the first vertex and aims at the second, which shows the
            ' figure's direction. The figure needs at least two vertices, because Item(1) is read
            ' here.
            SupExtEditor.DrawPointer(ActEdt, Vertices.Item(0), SupExtMath.Azimuth(Vertices.Item(0), Vertices.Item(1)), 8)
            '
            ' Draw Grips
            For I As Integer = 1 To Vertices.Count - 1
                SupExtEditor.DrawDot(ActEdt, Vertices.Item(I), 8)
            Next
            '
            ' Process Figures
            FigType = DotNetSupp.GenStrings.SplitLast(MyEntity.GetType.ToString, "")
            MyTrans.Commit()
        End Using
        '
        ' Insertion Options
        KeyPrpts = New PromptKeywordOptions(vbCrLf & "DS> Option:")
        KeyPrpts.Keywords.Add("Distance")
        KeyPrpts.Keywords.Add("Picked")
        KeyPrpts.Keywords.Add("Relative")
        If FigType = "Polyline3d" Or FigType = "FeatureLine" Then
            KeyPrpts.Keywords.Add("Surfaces")
        End If
        KeyRslts = ActEdt.GetKeywords(KeyPrpts)
        '
        If KeyRslts.Status = PromptStatus.OK Or KeyRslts.Status = PromptStatus.Keyword Then
            Select Case KeyRslts.StringResult
                Case "Distance"
                    '
                    ' Select Figure
                    Dim Found As Boolean = False
                    ' Each entered distance adds one vertex in a fresh transaction, so every
                    ' vertex inserted earlier is already part of Data when the next distances are
                    ' measured.
                    While Found = False
                        Using MyTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                            Dist = Double.MinValue
                            ' Keys are plan distances along the flattened curve, so enumerating
                            ' the dictionary returns the vertices in order along the figure
                            ' regardless of their order in Data.
                            Dim DistByPoint As New SortedDictionary(Of Double, Vertex3d)
                            Dim MyEntity As Entity = EdtRslts.ObjectId.GetObject(OpenMode.ForWrite)
                            Data = GenFigures.GetData(MyEntity)
                            Dim MyCurve As Curve = MyEntity
                            ' The flattened copy is a separate curve object, used only for
                            ' distance and parameter lookups, and it is disposed once the pass is
                            ' done.
                            Dim MyFlattened As Curve = SupExtCurve.Flattened(MyCurve)
                            For Each TemVtx As Vertex3d In Data
                                Dim TemDst As Double = MyFlattened.GetDistAtPoint(SupExtPoint3d.Flattened(TemVtx.Point, 0))
                                ' SortedDictionary.Add throws on a repeated key, so two vertices
                                ' at the same plan distance, or an entered distance equal to an
                                ' existing vertex's distance, stop the command.
                                DistByPoint.Add(TemDst, TemVtx)
                                ' Dist ends as the largest vertex distance, which is echoed as the
                                ' upper limit. For vertices at plan distances 0, 10 and 25, the
                                ' message offers 0.0 to 25.00.
                                Dist = Math.Max(Dist, TemDst)
                            Next
                            '
                            SupExtEditor.EchoString(ActEdt, "DS> Acceptable Values 0.0 to " & Dist.ToString("F2") & " ...", True)
                            Dim DstPromptOpts As New PromptDistanceOptions(vbCrLf & "DS> Vertex Distance:")
                            DstPromptOpts.AllowNone = True
                            Dim DstPromptResults As PromptDoubleResult = ActEdt.GetDistance(DstPromptOpts)
                            ' Pressing Enter or cancelling the distance prompt ends the loop; the
                            ' transaction is still committed, with nothing changed in that pass.
                            If DstPromptResults.Status = PromptStatus.OK Then
                                ' The parameter is found on the flattened curve, and at the next
                                ' line the original's point seen from above the flattened point
                                ' there is taken, so the new vertex takes the original figure's
                                ' elevation at that plan distance.
                                Dim MyParameter As Double = MyFlattened.GetParameterAtDistance(DstPromptResults.Value)
                                Dim NewVtx As New Vertex3d(MyCurve.GetClosestPointTo(MyFlattened.GetPointAtParameter(MyParameter), Vector3d.ZAxis, False))
                                ' With vertices at 0, 10 and 25, an entry of 17 is keyed between
                                ' 10 and 25, so the rebuilt list runs 0, 10, 17, 25.
                                DistByPoint.Add(DstPromptResults.Value, NewVtx)
                                '
                                ' Update the Figure
                                SupExtEditor.DrawDot(ActEdt, NewVtx.Point, 8)
                                ' Data is refilled in key order, so the new vertex lands in its
                                ' place along the figure rather than at the end of the list.
                                Data.Clear()
                                For Each TemKyp As KeyValuePair(Of Double, Vertex3d) In DistByPoint
                                    Data.Add(TemKyp.Value)
                                Next
                                GenFigures.SetData(MyEntity, Data)
                            Else
                                Found = True
                            End If
                            MyFlattened.Dispose()
                            MyTrans.Commit()
                        End Using
                    End While
                Case "Picked"
                    '
                    ' Select Figure
                    Dim Found As Boolean = False
                    ' Found is reset to True on each pass and set back to False only after a
                    ' successful insertion, so any declined prompt ends the loop.
                    While Found = False
                        Found = True
                        PntPrpts = New PromptPointOptions(vbCrLf & "DS> Point to Insert: ")
                        PntPrpts.AllowNone = True
                        PntRslts = ActEdt.GetPoint(PntPrpts)
                        If PntRslts.Status = PromptStatus.OK Then
                            ' OSMODE 1 is Endpoint snap, which steers the "After Vertex" pick onto
                            ' an existing vertex. The user's snap setting is saved so it can be
                            ' restored after the pick.
                            Dim OsnRsvVal As Short = CType(Application.GetSystemVariable("OSMODE"), Short)
                            Application.SetSystemVariable("OSMODE", 1)
                            PntRplcmntRslts = ActEdt.GetPoint(vbCrLf & "DS> After Vertex: ")
                            If PntRplcmntRslts.Status = PromptStatus.OK Then
                                Using MyTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                                    Dim MyEntity As Entity = EdtRslts.ObjectId.GetObject(OpenMode.ForWrite)
                                    Data = GenFigures.GetData(MyEntity)
                                    ' The new point is inserted right after the matched vertex, so
                                    ' it joins the segment that leaves that vertex. Its
                                    ' coordinates are used as picked, elevation included.
                                    Dim Index As Integer = Vertex3dList.IndexOf(Data, PntRplcmntRslts.Value)
                                    Data.Insert(Index + 1, New Vertex3d(PntRslts.Value))
                                    SupExtEditor.DrawDot(ActEdt, PntRslts.Value, 8)
                                    GenFigures.SetData(MyEntity, Data)
                                    MyTrans.Commit()
                                    Found = False
                                End Using
                            End If
                            ' The snap setting is restored whether or not the "After Vertex" pick
                            ' succeeded.
                            Application.SetSystemVariable("OSMODE", OsnRsvVal)
                        End If
                    End While
                Case "Relative"
                    ' The reference vertex is picked once with Endpoint snap, and the snap setting
                    ' is restored immediately after that pick.
                    Dim OsnRsvVal As Short = CType(Application.GetSystemVariable("OSMODE"), Short)
                    Application.SetSystemVariable("OSMODE", 1)
                    Dim PntSltRslts As PromptPointResult = ActEdt.GetPoint(vbCrLf & "DS> After Vertex: ")
                    Application.SetSystemVariable("OSMODE", OsnRsvVal)
                    '

                    Dim FndNwVtx As Boolean = False
                    ' The loop repeats while distances are entered and ends on the first empty or
                    ' cancelled distance prompt, or at once if the reference pick failed.
                    While Not FndNwVtx
                        FndNwVtx = True

                        If PntSltRslts.Status = PromptStatus.OK Then
                            DstPrpts = New PromptDistanceOptions(vbCrLf & "DS> Vertex Distance:")
                            DstPrpts.AllowNone = True
                            DstRslts = ActEdt.GetDistance(DstPrpts)
                            If DstRslts.Status = PromptStatus.OK Then
                                Using MyTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                                    Dim MyEntity As Entity = EdtRslts.ObjectId.GetObject(OpenMode.ForWrite)
                                    Data = GenFigures.GetData(MyEntity)

                                    Dim MyCurve As Curve = MyEntity
                                    Dim MyFlattened As Curve = SupExtCurve.Flattened(MyCurve)
                                    Dim DistByPoint As New SortedDictionary(Of Double, Vertex3d)
                                    For Each TemVtx As Vertex3d In Data
                                        Dim TemDst As Double = MyFlattened.GetDistAtPoint(SupExtPoint3d.Flattened(TemVtx.Point, 0))
                                        DistByPoint.Add(TemDst, TemVtx)
                                    Next

                                    ' The reference pick is projected onto the flattened curve, so
                                    ' the offsets below are plan distances measured from that
                                    ' vertex.
                                    Dim ClsPnt As Point3d = MyFlattened.GetClosestPointTo(PntSltRslts.Value, False)
                                    Dim CtpDst As Double = MyFlattened.GetDistAtPoint(ClsPnt)

                                    ' The offset always starts from the same reference vertex, not
                                    ' from the vertex added last. With the reference at plan
                                    ' distance 10, entries of 5 and then 8 add vertices at 15 and
                                    ' 18.
                                    Dim NewDst As Double = CtpDst + DstRslts.Value
                                    ' As with the Distance option, the original's point seen from
                                    ' above the flattened curve's point is taken, so the new
                                    ' vertex takes the figure's elevation at that plan distance.
                                    Dim NewPnt As Point3d = MyCurve.GetClosestPointTo(MyFlattened.GetPointAtDist(NewDst), Vector3d.ZAxis, False)
                                    SupExtEditor.DrawDot(ActEdt, NewPnt, 8)
                                    DistByPoint.Add(NewDst, New Vertex3d(NewPnt))
                                    '
                                    Data.Clear()
                                    For Each TemKyp As KeyValuePair(Of Double, Vertex3d) In DistByPoint
                                        Data.Add(TemKyp.Value)
                                    Next
                                    GenFigures.SetData(MyEntity, Data)
                                    MyFlattened.Dispose()
                                    MyTrans.Commit()
                                End Using
                                ' Refreshes the display after each commit, so the inserted vertex
                                ' and its dot show before the next prompt.
                                ActEdt.UpdateScreen()
                                FndNwVtx = False
                            End If

                        End If
                    End While
                Case "Surfaces"
                    '
                    ' Select Surfaces ...
                    ActEdt.WriteMessage(vbLf & "DS> Select Surfaces ...")
                    '
                    Dim FltLst As New List(Of TypedValue)
                    ' DXF start names limit the selection to TIN and grid surfaces.
                    FltLst.Add(New TypedValue(DxfCode.Start, "AECC_TIN_SURFACE,AECC_GRID_SURFACE"))
                    Dim SltFlt As New SelectionFilter(FltLst.ToArray)
                    SetRslts = ActEdt.GetSelection(SltFlt)
                    If SetRslts.Status = PromptStatus.OK Then
                        Using MyTrans As Transaction = ActDbs.TransactionManager.StartTransaction

                            Dim FigEnt As Entity = EdtRslts.ObjectId.GetObject(OpenMode.ForRead)
                            Dim FigDta As List(Of Vertex3d) = GenFigures.GetData(FigEnt)
                            '
                            Dim Vtcs As List(Of Point3d) = Vertex3dList.Points(FigDta)
                            Dim NewVtcs As New List(Of Point3d)
                            ' Each pair of consecutive vertices forms one segment, so a figure
                            ' with n vertices is tested over n-1 segments against every selected
                            ' surface.
                            For Cnt As Integer = 0 To Vtcs.Count - 2
                                Dim Cur As Point3d = Vtcs.Item(Cnt + 0)
                                Dim Nxt As Point3d = Vtcs.Item(Cnt + 1)

                                For Each SthObjId As ObjectId In SetRslts.Value.GetObjectIds
                                    Dim SthSrf As Autodesk.Civil.DatabaseServices.Surface = SthObjId.GetObject(OpenMode.ForRead)
                                    ' A ray starts at the segment's first vertex and follows the
                                    ' unit direction toward the next vertex. If the surface
                                    ' reports no point or rejects the arguments, that segment and
                                    ' surface pair simply adds nothing.
                                    Try
                                        Dim CurNxtVec As Vector3d = Cur.GetVectorTo(Nxt).GetNormal
                                        Dim CurNxtPnt As Point3d = SthSrf.GetIntersectionPoint(Cur, CurNxtVec)
                                        NewVtcs.Add(CurNxtPnt)
                                    Catch Xcp As Autodesk.Civil.PointNotOnEntityException
                                    Catch Exc As ArgumentException
                                    End Try
                                Next
                            Next
                            '
                            ' Update Vertices
                            If NewVtcs.Count > 0 Then
                                For Each TemPnt As Point3d In NewVtcs
                                    Vtcs.Add(TemPnt)
                                Next
                                ' The intersection points were appended after the original
                                ' vertices, so this reordering, taken relative to the original
                                ' first vertex, is what places them among the existing vertices.
                                SupExtPoint3d.SortByDist(Vtcs, Vtcs.Item(0))
                                FigDta.Clear()
                                For Each TemPnt As Point3d In Vtcs
                                    ' Each vertex is rebuilt from its point alone, and the whole
                                    ' list replaces the figure's data.
                                    FigDta.Add(New Vertex3d(TemPnt))
                                Next
                                GenFigures.SetData(FigEnt, FigDta)
                            Else
                                ' No intersections means the figure is left as it was.
                                SupExtEditor.EchoString(ActEdt, "DS> No Surface Intersections Found !!!", True)
                            End If
                            '
                            MyTrans.Commit()
                        End Using
                    End If
            End Select
        End If
        '
        ' Destroy the points 
        SupExtEditor.DrawClear(ActEdt)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Removes interior vertices whose outgoing direction continues the incoming direction within a
    ''' tolerance, across every selected figure, all in one transaction.
    ''' </summary>
    Sub Linear()
        '
        SupExtEditor.SetCommandHelp(ActEdt, "")
        '
        ' Clean Collinear Vertices
        ' ===========================================================================
        Dim EdtPrpts As PromptDoubleOptions
        Dim EdtRslts As PromptDoubleResult
        Dim DefTol As Double
        Dim TemSetObjIdLst As List(Of ObjectId)
        Dim Cntr As Integer
        Dim PrvAzmt As Double
        Dim CurAzmt As Double
        Dim NxtAzmt As Double
        Dim Nrm As Double
        Dim Dif As Double
        Dim CurPnt As Point3d
        Dim PrvPnt As Point3d
        Dim NxtPnt As Point3d
        Dim TemEnt As Entity
        Dim Fig As List(Of Vertex3d)
        Dim FigLen As Integer
        Dim Vtx As Integer
        Dim Scv As List(Of Integer)
        Dim SetRslts As PromptSelectionResult
        '
        ' Selecting Figures
        '  
        Dim RgsKey As String = "FigVtxLin" ' Store this command's values in the Windows Registry ...
        '
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FltLst As New List(Of TypedValue)
        ' The filter admits arcs, lines, polylines, splines and mlines as well as Civil 3D feature
        ' lines, survey figures and catchments; each is then read through GenFigures.GetData.
        FltLst.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SltFlt As New SelectionFilter(FltLst.ToArray)
        SetRslts = ActEdt.GetSelection(SltFlt)
        If SetRslts.Status <> PromptStatus.OK Then Exit Sub
        '
        ' Pick up the deflection tolerance
        EdtPrpts = New PromptDoubleOptions(vbCrLf & "DS> Deflection Tolerance:")
        ' The default is the last tolerance stored under this command's registry key, or 0.05 on
        ' the first run. The value entered is written back for the next run.
        EdtPrpts.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools", RgsKey, "DefTol", 0.05)
        EdtRslts = ActEdt.GetDouble(EdtPrpts)
        If EdtRslts.Status <> PromptStatus.OK Then Exit Sub
        '
        ' Update the Registry
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", RgsKey, "DefTol", EdtRslts.Value)
        '
        TemSetObjIdLst = New List(Of ObjectId)(SetRslts.Value.GetObjectIds)
        '
        Using MyTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Each selected object is read, tested and rewritten independently; Scv collects the
            ' indexes of the vertices to drop from that object.
            For Each TemObjId As ObjectId In SetRslts.Value.GetObjectIds
                Scv = New List(Of Integer)
                TemEnt = MyTrans.GetObject(TemObjId, OpenMode.ForRead)
                Fig = GenFigures.GetData(TemEnt)
                '
                FigLen = Fig.Count - 1
                ' An empty figure gives FigLen -1, so the loop does not run.
                For Cntr = 0 To FigLen
                    CurPnt = Fig.Item(Cntr).Point
                    ' Only interior vertices are tested, so the endpoints always stay and figures
                    ' with fewer than three vertices are never changed.
                    If Cntr > 0 AndAlso Cntr < (Fig.Count - 1) Then
                        NxtPnt = Fig.Item(Cntr + 1).Point
                        '
                        CurAzmt = SupExtMath.Azimuth(CurPnt, PrvPnt)
                        ' Adding 180 to the azimuth back toward the previous vertex gives the
                        ' direction a straight line would continue in. For example, a back azimuth
                        ' of 90 gives 270, and a next azimuth of 270.03 is within the 0.05
                        ' default, so the vertex is marked.
                        Nrm = DotNetSupp.GenMath.AzimuthNormal(DotNetSupp.GenDouble.Add(CurAzmt, 180))
                        NxtAzmt = SupExtMath.Azimuth(CurPnt, NxtPnt)
                        '
                        If DotNetSupp.GenDouble.FuzzEqual(Nrm, NxtAzmt, EdtRslts.Value) Then
                            Scv.Add(Cntr)
                        End If
                    End If
                    ' PrvPnt always holds the original previous vertex, even when that vertex was
                    ' marked. As a result, a run of small deflections can all be removed even
                    ' though their sum exceeds the tolerance.
                    PrvPnt = CurPnt
                Next
                '
                ' Update
                If Scv.Count > 0 Then
                    '
                    ' Displaying Markers
                    If MapDefault.DisGlyTog Then
                        ' Markers are drawn before removal, while the indexes in Scv still match
                        ' Fig.
                        For Each TemVtx As Integer In Scv
                            SupExtEditor.DrawDot(ActEdt, Fig.Item(TemVtx).Point, 4)
                        Next
                        SupExtEditor.EchoString(ActEdt, "DS> Use GMCLEAR to remove temporary markers !!!", True)
                    End If
                    '
                    Scv.Reverse()
                    ' Removing from the highest index down keeps the lower indexes valid. With Scv
                    ' = {2, 5}, removing 2 first would shift the vertex at 5 down to 4.
                    For Each TemCsg As Integer In Scv ' Delete in inverted order
                        Fig.RemoveAt(TemCsg)
                    Next
                    ' The pruned list is written back only for figures that lost at least one
                    ' vertex.
                    GenFigures.SetData(TemEnt, Fig)
                    '
                End If
            Next
            '
            MyTrans.Commit()
        End Using
        '
        Exit Sub

    End Sub

End Module
