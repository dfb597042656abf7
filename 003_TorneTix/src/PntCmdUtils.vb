' Provides four point commands that work on the active drawing: one averages selected survey
' points and keeps one of them, one builds points at the centroids of selected objects, one
' explodes proxy objects to recover points from their lines and labels, and one turns leaders and
' nearby text into points. Each command prompts through SupExtEditor, reads or changes entities
' inside a transaction on the active database, and ends by erasing, moving or adding points
' through the Points helpers. The keyword and numeric options they prompt for are saved to the
' registry and offered as defaults the next time.
Option Explicit On
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Module PntCmdUtils

    ''' <summary>
    ''' Averages the northing, easting and elevation of the selected survey points, then shows a
    ''' line, azimuth and distance from each point to that average. If the user then picks one of
    ''' the selected points, that point is moved to the average and all other selected points are
    ''' erased.
    ''' </summary>
    Public Sub Average()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Using MyTs As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Select Points to Process ...", True)
            Dim MyPnts As List(Of TorneTix.SurveyPoint) = Points.SelectPoints("")
            ' Nothing past this check runs on an empty selection, so the divisions by CntPnts
            ' below never divide by zero. The transaction is still committed.
            If MyPnts.Count > 0 Then
                Dim NtdSum As Double = 0.0, EstSum As Double = 0.0, ElvSum As Double = 0.0
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Total of (" & MyPnts.Count.ToString & ") Points Selected.", True)
                Dim CntPnts As Integer = MyPnts.Count
                For Each SurPnt As TorneTix.SurveyPoint In MyPnts
                    NtdSum = NtdSum + SurPnt.Northing
                    EstSum = EstSum + SurPnt.Easting
                    ElvSum = ElvSum + SurPnt.Elevation
                Next
                ' Point3d takes X, Y, Z, so easting is passed first. For northings 100, 101 and
                ' 105 the averaged Y is 306 / 3 = 102.
                Dim NewLoc As New Autodesk.AutoCAD.Geometry.Point3d(EstSum / CntPnts, NtdSum / CntPnts, ElvSum / CntPnts)
                ' Clears earlier temporary graphics so that only the lines for this run are shown.
                SupExtEditor.DrawClear(SupExtEditor.ActEdt())
                For Each SurPnt As TorneTix.SurveyPoint In MyPnts
                    Dim OldLoc As Autodesk.AutoCAD.Geometry.Point3d = SurPnt.Location
                    SupExtEditor.DrawLine(SupExtEditor.ActEdt(), OldLoc, NewLoc, 7)
                    ' Azimuth and distance are measured from each old location to the new one, so
                    ' each echoed line shows how far and in which direction that point would move.
                    Dim AngStr As String = DotNetSupp.GenFormat.FmtDmsAng(SupExtMath.Azimuth(OldLoc, NewLoc), 0)
                    Dim DisStr As String = SupExtMath.Distance(OldLoc, NewLoc, False).ToString("0.0000")
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), $"P:{SurPnt.Point}  A:{AngStr}  D:{DisStr}", True)
                Next
                ' Marks the averaged location so the user can see it while choosing which point to
                ' keep.
                SupExtEditor.DrawDot(SupExtEditor.ActEdt(), NewLoc, 10)
                Dim RetVal As TorneTix.Points.PickPoint = Points.SelectPoint("DS> Retain Point:", Nothing)
                ' The pick must be a valid id and one of the points in the current selection.
                ' Anything else, including a cancelled pick, leaves every point unchanged.
                If RetVal.PntOid.IsValid = True AndAlso MyPnts.Exists(Function(P) P.ObjectId.Equals(RetVal.PntOid)) Then
                    Dim ToErase As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
                    For Each SurPnt As TorneTix.SurveyPoint In MyPnts
                        ' Only the point whose ObjectId matches the pick is moved to the average.
                        ' Every other selected point is added to the erase list; a pick outside
                        ' the selection changes nothing.
                        If SurPnt.ObjectId.Equals(RetVal.PntOid) = True Then
                            ' The new location is assigned to the object first, and Relocate then
                            ' writes it to the drawing.
                            SurPnt.Location = NewLoc
                            Points.Relocate(SurPnt)
                        Else
                            ToErase.Add(SurPnt.ObjectId)
                        End If
                    Next
                    ' All erasures happen in one call after the loop, so the list of selected
                    ' points is never changed while it is being walked.
                    SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs(), ToErase)
                End If
                ' Removes the temporary lines and dot whether or not a point was kept.
                SupExtEditor.DrawClear(SupExtEditor.ActEdt())
            End If
            MyTs.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Makes one centroid per selected entity, using a method the user chooses, drops duplicate
    ''' centroids and adds a survey point at each remaining location.
    ''' </summary>
    Public Sub Centroids()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim FilterList(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
        Dim SlctnRs As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection()
        If SlctnRs.Status = PromptStatus.OK Then
            ' The position of a keyword in this list is the method number passed to Centroid. The
            ' order differs from the order in which the keywords are prompted; for example,
            ' "Extents" gives index 3.
            Dim Keywords As New List(Of String)({"Average", "Median", "Standard", "Extents", "Inside"})
            Dim KeyOptns As New Autodesk.AutoCAD.EditorInput.PromptKeywordOptions(vbCrLf & "DS> Method ")
            KeyOptns.Keywords.Add("Average")
            KeyOptns.Keywords.Add("Extents")
            KeyOptns.Keywords.Add("Inside")
            KeyOptns.Keywords.Add("Median")
            KeyOptns.Keywords.Add("Standard")
            ' Offers the method saved from the last run as the default, or "Standard" if none is
            ' stored.
            KeyOptns.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "PntMulCmd", "CenMth", "Standard")
            Dim KeyRslt As Autodesk.AutoCAD.EditorInput.PromptResult = SupExtEditor.ActEdt.GetKeywords(KeyOptns)
            If KeyRslt.Status = PromptStatus.OK Then
                ' Saves the choice before any work is done, so it becomes the next default even if
                ' the rest of the command adds nothing.
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", "PntMulCmd", "CenMth", KeyRslt.StringResult)
                Using MyTs As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                    Dim CenPnts As New List(Of Point3d)
                    Dim ObjIds As New ObjectIdCollection(SlctnRs.Value.GetObjectIds)
                    Dim ObjId As ObjectId
                    ' Each item is given to the ObjectId variable one at a time because the
                    ' collection is walked as Object.
                    For Each Obj As Object In ObjIds
                        ObjId = Obj
                        Dim MyEnt As Autodesk.AutoCAD.DatabaseServices.Entity = ObjId.GetObject(OpenMode.ForRead)
                        Dim MthNum As Integer = Keywords.IndexOf(KeyRslt.StringResult)
                        ' The points for the centroid come from SupExtEntity.Points, called with
                        ' -1.
                        Dim ObjPnts As List(Of Point3d) = SupExtEntity.Points(MyEnt, -1)
                        CenPnts.Add(SupExtPoint3d.Centroid(ObjPnts, MthNum))
                    Next
                    ' Duplicates are removed before the points are built, so entities that share a
                    ' centroid produce only one new point.
                    SupExtPoint3d.PurgeDups(CenPnts, False)
                    Dim NewPnts As New List(Of SurveyPoint)
                    For Each AnyPnt As Point3d In CenPnts
                        NewPnts.Add(New SurveyPoint(AnyPnt))
                    Next
                    ' Sends the points to Points.Add with False and an empty string.
                    Points.Add(NewPnts, False, "")
                    MyTs.Commit()
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Explodes the selected entities whose DXF name is in SkipList and reads their pieces. A point
    ''' is made where exactly two line segments cross, and it takes its number, elevation and
    ''' description from the text pieces.
    ''' </summary>
    Public Sub ConvertExplode()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim FilterList As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
        ' Uses "*" as the start filter so that any entity type can be selected. The type check is
        ' done per object in the loop.
        FilterList.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "*"))
        Dim SkipList As New List(Of String)({"ACAD_PROXY_ENTITY"})
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Objects to Explode & Analyze ...", True)
        Dim PntFilter As New Autodesk.AutoCAD.EditorInput.SelectionFilter(FilterList.ToArray)
        Dim SlctnRs As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(PntFilter)
        If SlctnRs.Status = PromptStatus.OK Then
            Dim ToErase As New List(Of ObjectId)
            Dim NewPnts As New List(Of SurveyPoint)
            Dim ObjIds As New List(Of ObjectId)(SlctnRs.Value.GetObjectIds())
            Using MyTs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                For Each ObjId As ObjectId In ObjIds
                    ' Only objects whose DXF class name is in SkipList are exploded. All other
                    ' selected objects are passed over without comment.
                    If SkipList.Contains(ObjId.ObjectClass.DxfName) Then
                        Dim Layer As String = ""
                        Dim ZndKeys As New List(Of TorneTix.Segment)
                        Dim LabInfo As New List(Of SupExtEditor.PntLabType)
                        ' The object is opened for write so that Explode can work on it. Its layer
                        ' is kept so the new point can be placed on the same layer.
                        Using MyObj As Autodesk.AutoCAD.DatabaseServices.Entity = ObjId.GetObject(OpenMode.ForWrite)
                            Layer = MyObj.Layer
                            Dim ObjCol As New DBObjectCollection
                            MyObj.Explode(ObjCol)
                            If ObjCol.Count > 0 Then
                                For Each ObjChld As Object In ObjCol
                                    ' Each exploded piece is matched by the upper-cased result of
                                    ' SplitLast on its .NET type name. Pieces of any other type
                                    ' are dropped.
                                    Select Case DotNetSupp.GenStrings.SplitLast(ObjChld.GetType.ToString, "").ToUpper
                                        Case "LINE"
                                            Using NewLine As Autodesk.AutoCAD.DatabaseServices.Line = DirectCast(ObjChld, Autodesk.AutoCAD.DatabaseServices.Line)
                                                Dim MyZnd As New TorneTix.Segment
                                                MyZnd.BegPnt = NewLine.StartPoint
                                                MyZnd.EndPnt = NewLine.EndPoint
                                                ZndKeys.Add(MyZnd)
                                            End Using
                                        Case "POLYLINE"
                                            Using NewPL As Autodesk.AutoCAD.DatabaseServices.Polyline = DirectCast(ObjChld, Autodesk.AutoCAD.DatabaseServices.Polyline)
                                                ' Only two-vertex polylines count as segments, so a
                                                ' polyline with more vertices adds nothing to
                                                ' ZndKeys.
                                                If NewPL.NumberOfVertices = 2 Then
                                                    Dim MyZnd As New TorneTix.Segment
                                                    MyZnd.BegPnt = NewPL.GetPoint3dAt(0)
                                                    MyZnd.EndPnt = NewPL.GetPoint3dAt(1)
                                                    ZndKeys.Add(MyZnd)
                                                End If
                                            End Using
                                        Case "MTEXT"
                                            Using NewMT As Autodesk.AutoCAD.DatabaseServices.MText = DirectCast(ObjChld, Autodesk.AutoCAD.DatabaseServices.MText)
                                                Dim TmpLab As New SupExtEditor.PntLabType
                                                TmpLab.PntLoc = NewMT.Location
                                                TmpLab.LabStr = NewMT.Text
                                                LabInfo.Add(TmpLab)
                                            End Using
                                    End Select
                                    ' Explode creates new objects that are never added to the
                                    ' database, so each piece is disposed of here whether or not
                                    ' it was used.
                                    ObjChld.Dispose()
                                Next
                            End If
                        End Using
                        Dim NewPnt As New Autodesk.AutoCAD.Geometry.Point2d
                        ' An intersection is tried only when exactly two segments were found. With
                        ' any other count NewPnt keeps its default value, and the IsValid check
                        ' decides what happens next.
                        If ZndKeys.Count = 2 Then
                            NewPnt = ZndKeys(0).IntersectPoint(ZndKeys(1))
                        End If
                        If TorneTix.SupExtPoint2d.IsValid(NewPnt) = True Then
                            Dim StaStr As String = "<Auto>"
                            Dim ElvNum As Double = 0.0
                            Dim DscStr As String = ""
                            ' Sorts each label by its content. A numeric label with a dot becomes
                            ' the elevation, a numeric label without a dot becomes the point
                            ' number, and any other label is added to the description with a
                            ' space. For labels "105", "123.45", "IP" and "FND" this gives point
                            ' 105, elevation 123.45 and description "IP FND". When several labels
                            ' fall in one group, the last numeric label decides that group's
                            ' value.
                            For Each MyInf As SupExtEditor.PntLabType In LabInfo
                                If IsNumeric(MyInf.LabStr) = True Then
                                    If MyInf.LabStr.Contains(".") = True Then
                                        ElvNum = DotNetSupp.GenStrings.ToDouble(MyInf.LabStr)
                                    Else
                                        StaStr = MyInf.LabStr
                                    End If
                                Else
                                    DscStr = DscStr & IIf(DotNetSupp.GenStrings.IsValid(DscStr), " ", "")
                                    DscStr = DscStr & MyInf.LabStr
                                End If
                            Next
                            Dim NewSrv As New SurveyPoint
                            NewSrv.Point = StaStr
                            ' The intersection is a 2D point, so Y becomes the northing and X the
                            ' easting.
                            NewSrv.Northing = NewPnt.Y
                            NewSrv.Easting = NewPnt.X
                            NewSrv.Elevation = ElvNum
                            NewSrv.RawDescription = DscStr
                            NewSrv.Layer = Layer
                            NewPnts.Add(NewSrv)
                            ' A source object is queued for erasure only if it produced a point.
                            ' Objects that fail are reported and left in place.
                            ToErase.Add(ObjId)
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Object [" & SupExtObjectId.AsString(ObjId) & "] Unable to determine point location !!!", True)
                        End If
                    End If
                Next
                ' Source objects are erased only when the DELOBJ system variable is greater than
                ' zero.
                If Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DELOBJ") > 0 Then
                    SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, ToErase)
                End If
                ' Points.Add returns the points it created. A shorter list than the one passed in
                ' means some points were not made.
                If Points.Add(NewPnts, True, "").Count < NewPnts.Count Then
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Creating One or More Points !!!", True)
                End If
                MyTs.Commit()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Makes one survey point at the base of each selected leader or multileader. The point takes
    ''' its text from the leader itself or, if the leader has none, from the cluster of nearby text
    ''' whose center is closest to the leader tip.
    ''' </summary>
    Public Sub ConvertLeaders()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim RegKey As String = "PntCnvLea"
        Dim FilterList As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
        FilterList.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "LEADER,MULTILEADER,MTEXT,TEXT"))
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Leaders & Additional Text/Mtext ...", True)
        Dim PntFilter As New Autodesk.AutoCAD.EditorInput.SelectionFilter(FilterList.ToArray)
        Dim SlctnRs As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(PntFilter)
        If SlctnRs.Status = PromptStatus.OK Then
            Dim SclOptn As New PromptDoubleOptions(vbCrLf & "DS> Bounding Box Expansion Scale:")
            ' The expansion scale is passed to MultipleClusters as the value that decides how text
            ' entities are grouped. The value saved from the last run is offered as the default,
            ' or 0.75 if none is stored.
            SclOptn.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools", RegKey, "SclOpt", 0.75)
            Dim SclRslt As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(SclOptn)
            If SclRslt.Status = PromptStatus.OK Then
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", RegKey, "SclOpt", SclRslt.Value)
                Dim MyLeads As New List(Of ObjectId)
                Dim MyTexts As New List(Of ObjectId)
                Dim NewPnts As New List(Of SurveyPoint)
                Using Ts As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                    ' First pass: splits the selection into leaders and text. Other entity types
                    ' that got through the filter are ignored.
                    For Each ObjId As ObjectId In SlctnRs.Value.GetObjectIds
                        Dim MyObj As Entity = ObjId.GetObject(OpenMode.ForRead)
                        If TypeOf MyObj Is Leader Then
                            MyLeads.Add(ObjId)
                        ElseIf TypeOf MyObj Is MLeader Then
                            MyLeads.Add(ObjId)
                        ElseIf TypeOf MyObj Is MText Then
                            MyTexts.Add(ObjId)
                        ElseIf TypeOf MyObj Is DBText Then
                            MyTexts.Add(ObjId)
                        End If
                    Next
                    ' A Leader's own annotation is taken out of the text list so it is not
                    ' clustered as free text. Multileaders are not checked here.
                    For Each ObjId As ObjectId In MyLeads
                        Dim MyObj As Entity = ObjId.GetObject(OpenMode.ForRead)
                        If TypeOf MyObj Is Leader Then
                            Dim MyLead As Leader = MyObj
                            If MyTexts.Contains(MyLead.Annotation) = True Then
                                MyTexts.Remove(MyLead.Annotation)
                            End If
                        End If
                    Next
                    Dim NowTime As Date = DateAndTime.Now()
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Obtaining Text/Mtext Clusters ... ", False)
                    ' DoEvents lets the echoed progress message appear before clustering starts.
                    DotNetSupp.GenSystem.DoEvents()
                    Dim TxtGrps As List(Of List(Of ObjectId)) = SupExtText.MultipleClusters(MyTexts, SclRslt.Value)
                    Dim TxtLocs As New List(Of Point3d)
                    ' Each cluster is reduced to the center of the combined extents of its
                    ' members. These centers are what the leader tips are measured against.
                    For Each TxtIds As List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId) In TxtGrps
                        Dim MyExt As New Autodesk.AutoCAD.DatabaseServices.Extents3d
                        For Each TxtId As Autodesk.AutoCAD.DatabaseServices.ObjectId In TxtIds
                            Dim TxtEnt As Autodesk.AutoCAD.DatabaseServices.Entity = TxtId.GetObject(OpenMode.ForRead)
                            MyExt.AddExtents(TxtEnt.GeometricExtents)
                        Next
                        TxtLocs.Add(SupExtExtents3d.Center(MyExt))
                    Next
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Obtaining Text/Mtext Clusters ... " &
                                            DateAndTime.Now.Subtract(NowTime).TotalSeconds.ToString("0.0000 Seconds"), True)
                    DotNetSupp.GenSystem.DoEvents()
                    ' Second pass: reads each leader's base point, tip point and own text. Both
                    ' Leader and MLeader go through the same SupExt helpers.
                    For Each ObjId As ObjectId In MyLeads
                        Dim BasPnt As Point3d = Nothing, TipPnt As Point3d = Nothing
                        Dim NoteTxt As String = ""
                        Dim MyObj As Entity = ObjId.GetObject(OpenMode.ForRead)
                        If TypeOf MyObj Is Leader Then
                            Dim MyLead As Leader = MyObj
                            BasPnt = SupExtLeader.BasePoint(MyLead)
                            TipPnt = SupExtLeader.TipPoint(MyLead)
                            NoteTxt = SupExtEntity.GetText(MyLead, False)
                        ElseIf TypeOf MyObj Is MLeader Then
                            Dim MyLead As MLeader = MyObj
                            BasPnt = SupExtLeader.BasePoint(MyLead)
                            TipPnt = SupExtLeader.TipPoint(MyLead)
                            NoteTxt = SupExtEntity.GetText(MyLead, False)
                        End If
                        ' When the leader has no text of its own, the cluster whose center is
                        ' nearest the tip is used. Clusters are not removed after use, so two
                        ' leaders can take the same cluster.
                        If DotNetSupp.GenStrings.IsInvalid(NoteTxt) = True Then
                            Dim LocInx As Integer = -1
                            ' The distance starts at Double.MaxValue so the first cluster always
                            ' wins the first comparison. With no clusters, LocInx stays at -1 and
                            ' no text is added.
                            Dim LocLen As Double = System.Double.MaxValue
                            For Wrk As Integer = 0 To TxtGrps.Count - 1 Step 1
                                Dim NewDis As Double = SupExtMath.Distance(TipPnt, TxtLocs(Wrk), False)
                                If NewDis < LocLen Then
                                    LocLen = NewDis
                                    LocInx = Wrk
                                End If
                            Next
                            If LocInx > -1 Then
                                For Each TxtId As Autodesk.AutoCAD.DatabaseServices.ObjectId In TxtGrps(LocInx)
                                    Dim MyEnt As Autodesk.AutoCAD.DatabaseServices.Entity = TxtId.GetObject(OpenMode.ForRead)
                                    ' Cluster members are joined with carriage returns so that
                                    ' each text entity becomes one line in the parsing below.
                                    NoteTxt = NoteTxt & IIf(DotNetSupp.GenStrings.IsValid(NoteTxt), vbCr, "")
                                    NoteTxt = NoteTxt & SupExtEntity.GetText(MyEnt, False)
                                Next
                            End If
                        End If
                        ' A point is made only when the base point is valid. The text parsing
                        ' below then sets its number, elevation and description.
                        If SupExtPoint3d.IsValid(BasPnt) = True Then
                            Dim NewSrv As New SurveyPoint
                            NewSrv.Point = "<Auto>"
                            NewSrv.Location = BasPnt
                            If DotNetSupp.GenStrings.IsValid(NoteTxt) = True Then
                                Dim TxtLnes As New List(Of String)(NoteTxt.Split(vbCr))
                                For Each InfLne As String In TxtLnes
                                    ' Lines that start with N= or E= are skipped, since the
                                    ' location already comes from the leader base.
                                    If InfLne.Trim.StartsWith("N=") = False AndAlso
                           InfLne.Trim.StartsWith("E=") = False Then
                                        ' A line that starts with ELEV in any case sets the
                                        ' elevation from the line with its non-numeric characters
                                        ' stripped. For example, "Elev 123.45" gives 123.45.
                                        If InfLne.Trim.ToUpper.StartsWith("ELEV") = True Then
                                            SupExtPoint3d.SetElevAbsolute(NewSrv.Location,
                                     DotNetSupp.GenStrings.ToDouble(DotNetSupp.GenStrings.StripNonNumber(InfLne, True)))
                                        Else
                                            ' For other lines, a numeric result from Numbers that
                                            ' contains a dot is read as an elevation. A numeric
                                            ' result without a dot makes the whole line the point
                                            ' number.
                                            Dim CurLne As String = DotNetSupp.GenStrings.Numbers(InfLne)
                                            If IsNumeric(CurLne) = True Then
                                                If CurLne.Contains(".") = True Then
                                                    SupExtPoint3d.SetElevAbsolute(NewSrv.Location,
                                              DotNetSupp.GenStrings.ToDouble(CurLne))
                                                Else
                                                    NewSrv.Point = InfLne
                                                End If
                                            End If
                                            ' Every line that is not skipped and not an ELEV line
                                            ' overwrites the description, so the last such line is
                                            ' the one kept.
                                            NewSrv.RawDescription = InfLne
                                        End If
                                    End If
                                Next
                            End If
                            NewPnts.Add(NewSrv)
                        End If
                    Next
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Posting Points to Drawing ... ", False)
                    DotNetSupp.GenSystem.DoEvents()
                    ' The points are audited before being added to the drawing.
                    PointList.Audit(NewPnts)
                    Points.Add(NewPnts, False, "")
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Posting Points to Drawing ... Done.", True)
                    DotNetSupp.GenSystem.DoEvents()
                    ' The commit runs whether or not any point was made, ending the single
                    ' transaction used by both passes.
                    Ts.Commit()
                End Using
            End If
        End If
    End Sub
End Module
