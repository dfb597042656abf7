Imports System.Collections.Generic
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports TorneTix.SupExtEditor
Imports TorneTix.SupExtDatabase

Partial Module FigCmdUtils

    ''' <summary>
    ''' Status of a command that completed normally (ObjectARX RTNORM), as SupExtEditor.RunCommand
    ''' returns it; Fillet compares with it.
    ''' </summary>
    Private Const RTNORM As Integer = 5100

#Region "Mirror, Mark, Weed"

    ''' <summary>
    ''' Mirrors the selected figures about a picked line. The mirrored copies are added to the
    ''' drawing; answering Yes to "Erase Source" mirrors the figures in place instead.
    ''' </summary>
    Public Sub Mirror()

        SetCommandHelp(ActEdt, "")
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FltLst As New List(Of TypedValue)
        ' The DXF start-name filter limits the selection to the line, arc, polyline, spline,
        ' multiline and Civil 3D figure types; Mark and Weed use the same list.
        FltLst.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SetRes As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(FltLst.ToArray))
        If SetRes.Status <> PromptStatus.OK Then Exit Sub

        Dim BegRes As PromptPointResult = ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> First Point of Mirror Line:"))
        If BegRes.Status <> PromptStatus.OK Then Exit Sub
        Dim EndOpt As New PromptPointOptions(vbCrLf & "DS> Second Point of Mirror Line:")
        EndOpt.UseBasePoint = True
        ' With a base point set, the editor draws a rubber-band line from the first pick while the
        ' second point is chosen.
        EndOpt.BasePoint = BegRes.Value
        Dim EndRes As PromptPointResult = ActEdt.GetPoint(EndOpt)
        If EndRes.Status <> PromptStatus.OK Then Exit Sub

        ' The mirror line is taken in plan, so elevations are kept.
        Dim BegPnt As New Point3d(BegRes.Value.X, BegRes.Value.Y, 0.0#)
        Dim EndPnt As New Point3d(EndRes.Value.X, EndRes.Value.Y, 0.0#)
        ' Two equal plan points give a zero direction vector, which cannot span the mirror plane,
        ' so the command stops before building the matrix.
        If BegPnt.DistanceTo(EndPnt) = 0.0# Then
            EchoString(ActEdt, "DS> Mirror Line Points Must Differ !!!", True)
            Exit Sub
        End If

        Dim KeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Erase Source Figures?")
        KeyOpt.Keywords.Add("Yes")
        KeyOpt.Keywords.Add("No")
        ' The stored answer becomes the default, and "No" is used when nothing is stored yet.
        KeyOpt.Keywords.Default = GenRegistry.RegGetValue("C3DTools", "FigDrwMir", "DelSrc", "No")
        Dim KeyRes As PromptResult = ActEdt.GetKeywords(KeyOpt)
        If KeyRes.Status <> PromptStatus.OK And KeyRes.Status <> PromptStatus.Keyword Then Exit Sub
        ' The answer is saved before any figure is changed, so it becomes the next default even if
        ' the mirror later fails.
        GenRegistry.RegPutValue("C3DTools", "FigDrwMir", "DelSrc", KeyRes.StringResult)

        ' The plane passes through the first point and contains both the mirror line and the Z
        ' axis, so it is vertical. Reflecting across it flips X and Y across the line and leaves Z
        ' unchanged. For example, a line from (0,0) to (10,0) sends (3,4,7) to (3,-4,7).
        Dim MirMat As Matrix3d = Matrix3d.Mirroring(New Plane(BegPnt, BegPnt.GetVectorTo(EndPnt), Vector3d.ZAxis))
        Dim FigCnt As Integer = 0
        Using MyTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' New copies are always appended to model space.
            Dim MdlSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            For Each FigOid As ObjectId In SetRes.Value.GetObjectIds
                Dim FigEnt As Entity = MyTrans.GetObject(FigOid, OpenMode.ForWrite)
                If KeyRes.StringResult = "Yes" Then
                    ' With "Yes", the source itself is reflected and no copy is made.
                    FigEnt.TransformBy(MirMat)
                Else
                    ' The copy belongs to the database only after it is appended and registered
                    ' with the transaction, and it is kept only if the transaction commits.
                    Dim NewEnt As Entity = FigEnt.GetTransformedCopy(MirMat)
                    MdlSpc.AppendEntity(NewEnt)
                    MyTrans.AddNewlyCreatedDBObject(NewEnt, True)
                End If
                ' Every selected object is counted in both modes.
                FigCnt += 1
            Next
            MyTrans.Commit()
        End Using
        EchoString(ActEdt, "DS> Figures Mirrored: " & CStr(FigCnt), True)

    End Sub

    ''' <summary>
    ''' Marks the selected figures with temporary graphics: a dot at every vertex, or only the start
    ''' (triangle) and end (plus) vertices. The vertex count of each figure is reported.
    ''' </summary>
    Public Sub Mark()

        SetCommandHelp(ActEdt, "")
        ' Markers left by an earlier run are cleared before the new ones are drawn.
        DrawClear(ActEdt)
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FltLst As New List(Of TypedValue)
        FltLst.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SetRes As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(FltLst.ToArray))
        If SetRes.Status <> PromptStatus.OK Then Exit Sub

        Dim KeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Mark:")
        KeyOpt.Keywords.Add("Vertices")
        KeyOpt.Keywords.Add("Ends")
        KeyOpt.Keywords.Default = GenRegistry.RegGetValue("C3DTools", "FigMrkOpt", "PriOpt", "Vertices")
        Dim KeyRes As PromptResult = ActEdt.GetKeywords(KeyOpt)
        If KeyRes.Status <> PromptStatus.OK And KeyRes.Status <> PromptStatus.Keyword Then Exit Sub
        GenRegistry.RegPutValue("C3DTools", "FigMrkOpt", "PriOpt", KeyRes.StringResult)

        Dim MrkCnt As Integer = 0
        Using MyTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each FigOid As ObjectId In SetRes.Value.GetObjectIds
                Dim FigEnt As Entity = MyTrans.GetObject(FigOid, OpenMode.ForRead)
                Dim FigVtx As List(Of Vertex3d) = GenFigures.GetData(FigEnt)
                ' A figure with no vertices gets no markers and no vertex-count line.
                If FigVtx.Count = 0 Then Continue For
                If KeyRes.StringResult = "Ends" Then
                    ' A figure with one vertex gets both markers on the same point and still adds
                    ' 2 to the count.
                    DrawTriangle(ActEdt, FigVtx.Item(0).Point, 10)
                    DrawPlus(ActEdt, FigVtx.Item(FigVtx.Count - 1).Point, 10)
                    MrkCnt += 2
                Else
                    For Each CurVtx As Vertex3d In FigVtx
                        DrawDot(ActEdt, CurVtx.Point, 4)
                    Next
                    ' MrkCnt counts drawn markers: 2 per figure in Ends mode, and one per vertex
                    ' otherwise.
                    MrkCnt += FigVtx.Count
                End If
                EchoString(ActEdt, "DS> " & FigEnt.Handle.ToString & ": " & CStr(FigVtx.Count) & " Vertices", True)
            Next
            MyTrans.Commit()
        End Using
        EchoString(ActEdt, "DS> Markers: " & CStr(MrkCnt), True)
        ' The markers are temporary graphics, not database objects, so they stay on screen until
        ' they are cleared.
        EchoString(ActEdt, "DS> Use GMCLEAR to remove temporary markers !!!", True)

    End Sub

    ''' <summary>
    ''' Weeds the vertices of the selected figures: a vertex closer (3D) than the weed distance to
    ''' the last kept vertex is removed. The first and last vertices are always kept.
    ''' </summary>
    Public Sub Weed()

        SetCommandHelp(ActEdt, "")
        Dim RgsKey As String = "FigVtxWed"
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FltLst As New List(Of TypedValue)
        FltLst.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SetRes As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(FltLst.ToArray))
        If SetRes.Status <> PromptStatus.OK Then Exit Sub

        Dim DisOpt As New PromptDistanceOptions(vbCrLf & "DS> Weed Distance:")
        ' The stored value is converted with CDbl, and 1.0 is used on first run.
        DisOpt.DefaultValue = CDbl(GenRegistry.RegGetValue("C3DTools", RgsKey, "WedDis", 1.0#))
        Dim DisRes As PromptDoubleResult = ActEdt.GetDistance(DisOpt)
        If DisRes.Status <> PromptStatus.OK Then Exit Sub
        GenRegistry.RegPutValue("C3DTools", RgsKey, "WedDis", DisRes.Value)

        Dim DelCnt As Integer = 0
        Using MyTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each FigOid As ObjectId In SetRes.Value.GetObjectIds
                Dim FigEnt As Entity = MyTrans.GetObject(FigOid, OpenMode.ForWrite)
                Dim FigVtx As List(Of Vertex3d) = GenFigures.GetData(FigEnt)
                ' With fewer than three vertices there is no interior vertex to drop, so the
                ' figure is left as it is.
                If FigVtx.Count < 3 Then Continue For
                Dim NewVtx As New List(Of Vertex3d)
                NewVtx.Add(FigVtx.Item(0))
                For VtxInd As Integer = 1 To FigVtx.Count - 2
                    ' Each vertex is measured in 3D against the last kept vertex, not its original
                    ' neighbour, so a run of short steps adds up. For example, with a weed
                    ' distance of 1.0 and X values 0, 0.4, 0.8, 1.2, 5, the vertices at 0.4 and
                    ' 0.8 are dropped, 1.2 is kept, and 2 are removed. A weed distance of 0 keeps
                    ' every vertex.
                    If FigVtx.Item(VtxInd).Point.DistanceTo(NewVtx.Item(NewVtx.Count - 1).Point) >= DisRes.Value Then
                        NewVtx.Add(FigVtx.Item(VtxInd))
                    End If
                Next
                ' The last vertex is added even if it lies within the weed distance of the last
                ' kept vertex.
                NewVtx.Add(FigVtx.Item(FigVtx.Count - 1))
                ' SetData is called only when vertices were removed, so an unchanged figure is not
                ' rewritten.
                If NewVtx.Count < FigVtx.Count Then
                    DelCnt += FigVtx.Count - NewVtx.Count
                    GenFigures.SetData(FigEnt, NewVtx)
                End If
            Next
            MyTrans.Commit()
        End Using
        EchoString(ActEdt, "DS> Vertices Removed: " & CStr(DelCnt), True)

    End Sub

    ''' <summary>Asks for the figure whose vertices FigVtxDel and FigVtxEdt work on; Nothing when none is picked.</summary>
    Private Function VertexFigure() As PromptEntityResult
        Dim EntOpt As New PromptEntityOptions(vbLf & "DS> Select Figure:")
        ' The reject message is set before the allowed classes, which PromptEntityOptions
        ' requires.
        EntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' True accepts only these exact classes, not classes derived from them.
        EntOpt.AddAllowedClass(GetType(Polyline), True)
        EntOpt.AddAllowedClass(GetType(Polyline2d), True)
        EntOpt.AddAllowedClass(GetType(Polyline3d), True)
        EntOpt.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.FeatureLine), True)
        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(EntOpt)
        ' Callers get Nothing for any status other than OK, so they must test for Nothing.
        If EntRes.Status <> PromptStatus.OK Then Return Nothing
        Return EntRes
    End Function

    ''' <summary>Index of the vertex nearest (in plan) to the picked point.</summary>
    Private Function VertexNearest(ByVal VtxLst As List(Of Vertex3d), ByVal PckPnt As Point3d) As Integer
        Dim BesInd As Integer = 0
        ' With an empty list the loop never runs and 0 is returned.
        Dim BesDis As Double = Double.MaxValue
        For VtxInd As Integer = 0 To VtxLst.Count - 1
            Dim VtxDis As Double = SupExtMath.Distance(VtxLst.Item(VtxInd).Point, PckPnt, False)
            ' Because the test is a strict less-than, a tie keeps the lower index.
            If VtxDis < BesDis Then
                BesDis = VtxDis
                BesInd = VtxInd
            End If
        Next
        Return BesInd
    End Function

#End Region

End Module
