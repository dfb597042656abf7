' Provides four AutoCAD commands that create, merge or replace survey points from selected drawing
' objects. Average moves one chosen point onto the mean of the selected points and erases the
' rest. Centroids adds a point at a computed center of each selected entity. ConvertExplode turns
' proxy entities into points, using two exploded segments for the location and exploded text for
' number, elevation and description. ConvertLeaders places points at leader base points and takes
' their text either from the leader or from the nearest text cluster. Each command finishes its
' prompts before committing a single transaction, and Centroids and ConvertLeaders save the last
' answer with RegPutValue so that it becomes the next default.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports DotNetSupp

Partial Public Module PntCmdUtils

    ''' <summary>
    ''' Sums the selected points, divides by the count, shows a temporary vector from each point to
    ''' the mean, then lets the user keep one of the selected points at the mean.
    ''' </summary>
    Public Sub Average()
        Call SetCommandHelp(ActEdt(), "")
        ' --- Select Points ---

        Using DbsTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            ' --- Verify User Input ---
            Call EchoString(ActEdt, "DS> Select Points to Process ...", True)
            Dim Points As List(Of SurveyPoint) = TorneTix.Points.SelectPoints("")
            ' The count check also prevents the division by SumPnts below from dividing by zero
            ' when nothing is picked.
            If Points.Count > 0 Then ' User has selected point(s) 
                Call EchoString(ActEdt, "DS> Total of (" & Points.Count.ToString & ") Points Selected.", True)

                ' --- Sum The Points ---
                Dim Northing As Double, Easting As Double, Elevation As Double, SumPnts As Integer
                ' SumPnts is the divisor for all three sums. For example, northings 100 and 104
                ' average to 102, and elevations 10 and 12 average to 11.
                SumPnts = Points.Count
                For Each Pnt As SurveyPoint In Points
                    Northing += Pnt.Northing
                    Easting += Pnt.Easting
                    Elevation += Pnt.Elevation
                Next Pnt

                ' --- Average The Points ---
                Dim Pnt3d As New Point3d(Easting / SumPnts, Northing / SumPnts, Elevation / SumPnts)

                ' --- Show Results ---
                Call DrawClear(ActEdt)
                For Each Pnt As SurveyPoint In Points
                    Dim Loc3d As Point3d = Pnt.Location
                    ' Draws a temporary vector in color 7 from each original point to the mean.
                    ' These vectors are only on screen and are removed by DrawClear.
                    Call DrawLine(ActEdt, Loc3d, Pnt3d, 7)

                    ' --- Alert User ---
                    Dim strAngle As String = FmtDmsAng(Azimuth(Loc3d, Pnt3d), 0)
                    Dim dblDist As Double = Distance(Loc3d, Pnt3d, False), strDist As String = dblDist.ToString("0.0000")
                    ' Reports the point number, the azimuth from the point to the mean in DMS, and
                    ' the distance to four decimals, so the user can judge the spread before
                    ' choosing a point.
                    Call EchoString(ActEdt, String.Format("P:{0}  A:{1}  D:{2}", Pnt.Point, strAngle, strDist), True)

                Next Pnt

                ' --- Show Averaged Point ---
                Call DrawDot(ActEdt, Pnt3d, 10)

                ' --- Have User Select Which Point to Retain ---
                Dim RsltPnt As TorneTix.Points.PickPoint = TorneTix.Points.SelectPoint("DS> Retain Point:", Nothing)
                ' The kept point must be one of the points selected above. Cancelling the prompt
                ' or picking any other point leaves every point unchanged.
                If RsltPnt.PntOid.IsValid AndAlso Points.Exists(Function(P) P.ObjectId.Equals(RsltPnt.PntOid)) Then ' User has selected point to retain ...

                    ' Ids are collected in the loop and erased in one call afterwards. With a
                    ' single selected point the list stays empty.
                    Dim ObjIds2Erase As New List(Of ObjectId)
                    For Each Pnt As TorneTix.SurveyPoint In Points
                        If Pnt.ObjectId.Equals(RsltPnt.PntOid) Then ' Retain point
                            ' The kept point takes the full 3D mean, elevation included, and
                            ' Relocate writes the new location back.
                            Pnt.Location = Pnt3d
                            TorneTix.Points.Relocate(Pnt)
                        Else ' Erase point
                            Call ObjIds2Erase.Add(Pnt.ObjectId)
                        End If
                    Next Pnt
                    Call ObjectErase(ActDbs, ObjIds2Erase)

                End If
                ' Clears the temporary vectors whether or not a point was kept.
                Call DrawClear(ActEdt)

            End If
            ' The transaction is committed even when nothing was selected or kept.
            DbsTrn.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Computes one center per selected entity with the chosen method, passes the centers through
    ''' PurgeDups, and adds a survey point at each center that remains.
    ''' </summary>
    Public Sub Centroids()
        Call SetCommandHelp(ActEdt(), "")
        Dim Selections As PromptSelectionResult
        Dim Filter(0) As TypedValue
        Selections = ActEdt.GetSelection()
        If Selections.Status <> PromptStatus.OK Then Exit Sub
        ' The index of the chosen keyword in this list is the method number passed to Centroid.
        ' For example, Median gives 1 and Inside gives 4. The prompt's keyword order differs, but
        ' the lookup is by name.
        Dim Methods As New List(Of String)(New String() {"Average", "Median", "Standard", "Extents", "Inside"})
        Dim PrmOpt As New PromptKeywordOptions(vbCrLf & "DS> Method ")
        PrmOpt.Keywords.Add("Average") : PrmOpt.Keywords.Add("Extents") : PrmOpt.Keywords.Add("Inside") : PrmOpt.Keywords.Add("Median") : PrmOpt.Keywords.Add("Standard")
        ' The default comes from the last saved choice, or Standard when nothing has been saved
        ' yet.
        PrmOpt.Keywords.Default = RegGetValue("C3DTools", "PntMulCmd", "CenMth", "Standard")
        Dim Input As PromptResult : Input = ActEdt.GetKeywords(PrmOpt)
        If Input.Status <> PromptStatus.OK Then Exit Sub
        ' The choice is saved before any entity is processed, so it becomes the default even if a
        ' later step fails.
        Call RegPutValue("C3DTools", "PntMulCmd", "CenMth", Input.StringResult)

        Using TRS = ActDbs.TransactionManager.StartTransaction()
            Dim CenPnts As New List(Of Point3d)
            Dim ObjS As New ObjectIdCollection(Selections.Value.GetObjectIds)
            For Each ObjTmp In ObjS
                Dim ObjID As ObjectId = ObjTmp
                Dim ObjENT As Entity = ObjID.GetObject(OpenMode.ForRead)
                Dim meth As Integer = Methods.IndexOf(Input.StringResult)
                ' The entity's points are reduced to a single Point3d by the chosen method and
                ' collected in CenPnts.
                Dim Locs As List(Of Point3d) = SupExtEntity.Points(ObjENT, -1.0)
                CenPnts.Add(SupExtPoint3d.Centroid(Locs, meth))
            Next ObjTmp
            SupExtPoint3d.PurgeDups(CenPnts, False)
            Dim SurPnts As New List(Of SurveyPoint)
            For Each LcnCntr As Point3d In CenPnts
                SurPnts.Add(New SurveyPoint(LcnCntr))
            Next LcnCntr
            ' All centers are posted in one Add call after the loop.
            TorneTix.Points.Add(SurPnts, False, "")
            TRS.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Explodes each selected proxy entity in memory and reads its two segments and its text. It
    ''' creates a survey point on the proxy's layer, and erases the proxies only when the DELOBJ
    ''' system variable is above zero.
    ''' </summary>
    Public Sub ConvertExplode()
        Call SetCommandHelp(ActEdt(), "")
        ' The wildcard accepts any entity in the selection. The proxy test is made per object
        ' below.
        Dim Filter As New SelectionFilter({New TypedValue(DxfCode.Start, "*")})
        Dim ProxyNames As New List(Of String)(New String() {"ACAD_PROXY_ENTITY"})
        Call EchoString(ActEdt(), "DS> Select Objects to Explode & Analyze ...", True)
        Dim Input As PromptSelectionResult = ActEdt.GetSelection(Filter)
        If Input.Status <> PromptStatus.OK Then Exit Sub

        Dim ObjDlts As New List(Of ObjectId)
        Dim Points As New List(Of SurveyPoint)
        Dim ObjIds As New List(Of ObjectId)(Input.Value.GetObjectIds)
        Using TRS As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each Obj As ObjectId In ObjIds
                ' Only objects whose DXF class is ACAD_PROXY_ENTITY are processed. Any other
                ' selected object is skipped without a message.
                If ProxyNames.Contains(Obj.ObjectClass.DxfName) Then
                    Dim ObjLay As String = ""
                    Dim Segs As New List(Of Segment)
                    Dim Txts As New List(Of SupExtEditor.PntLabType)
                    Using ObjENTx As Entity = Obj.GetObject(OpenMode.ForWrite)
                        ObjLay = ObjENTx.Layer

                        Dim DBOC As New DBObjectCollection
                        ' Explode returns new objects that are not added to the database, so each
                        ' one is disposed after it has been read.
                        Call ObjENTx.Explode(DBOC)
                        If DBOC.Count > 0 Then
                            For Each DBOB As Object In DBOC
                                ' The case labels expect the upper-cased short class name of the
                                ' exploded object, such as LINE for a Line.
                                Select Case DotNetSupp.GenStrings.SplitLast(DBOB.GetType.ToString(), "").ToUpper
                                    Case "LINE"
                                        Using LinSeg As Line = DBOB
                                            Dim Seg As New Segment
                                            Seg.BegPnt = LinSeg.StartPoint
                                            Seg.EndPnt = LinSeg.EndPoint
                                            Call Segs.Add(Seg)
                                        End Using
                                    Case "POLYLINE"
                                        Using Pline As Polyline = DBOB
                                            ' Only two-vertex polylines count as segments. Longer
                                            ' polylines are ignored.
                                            If Pline.NumberOfVertices = 2 Then
                                                Dim RawSeg As New Segment
                                                RawSeg.BegPnt = Pline.GetPoint3dAt(0)
                                                RawSeg.EndPnt = Pline.GetPoint3dAt(1)
                                                Call Segs.Add(RawSeg)
                                            End If
                                        End Using
                                    Case "MTEXT"
                                        Using Text As MText = DBOB
                                            Dim Lab As New SupExtEditor.PntLabType
                                            Lab.PntLoc = Text.Location
                                            Lab.LabStr = Text.Text
                                            Txts.Add(Lab)
                                        End Using
                                End Select
                                ' Every exploded object is disposed, including those of types no
                                ' case matched.
                                Call DBOB.Dispose()
                            Next DBOB
                        End If
                    End Using

                    ' --- Get Pnt Location ---
                    Dim PntLoc As Point2d = Nothing
                    ' A location is taken only from exactly two segments, at their intersection.
                    ' With one segment or three, PntLoc keeps its default and the object is
                    ' reported below.
                    If Segs.Count = 2 Then PntLoc = Segs.Item(0).IntersectPoint(Segs.Item(1))
                    If PntLoc.IsValid Then

                        ' --- Extract Pnt Number, Elev & Desc ---
                        Dim PntNbr As String = "<Auto>"
                        Dim Elevaton As Double = 0.0
                        Dim Desc As String = ""
                        For Each Lbl As SupExtEditor.PntLabType In Txts
                            ' Numeric labels with a dot set the elevation, and those without a dot
                            ' set the point number. For example, 123.45 is an elevation and 1001
                            ' is a number. A later label overwrites an earlier one.
                            If IsNumeric(Lbl.LabStr) Then
                                If Lbl.LabStr.Contains(".") Then Elevaton = DotNetSupp.GenStrings.ToDouble(Lbl.LabStr) Else PntNbr = Lbl.LabStr
                            Else
                                ' Non-numeric labels are joined with single spaces into the
                                ' description.
                                Desc &= IIf(Desc.IsValid, " ", "")
                                Desc &= Lbl.LabStr
                            End If
                        Next Lbl

                        ' --- Add Point ---
                        Dim SurPnt As New SurveyPoint
                        SurPnt.Point = PntNbr
                        SurPnt.Northing = PntLoc.Y
                        SurPnt.Easting = PntLoc.X
                        SurPnt.Elevation = Elevaton
                        SurPnt.RawDescription = Desc
                        SurPnt.Layer = ObjLay
                        Call Points.Add(SurPnt)
                        ' Only proxies that became points are queued for erasing.
                        Call ObjDlts.Add(Obj)

                    Else
                        Call EchoString(ActEdt(), "DS> Object [" & AsString(Obj) & "] Unable to determine point location !!!", True)
                    End If


                End If
            Next Obj
            ' When DELOBJ is zero or less, the source proxies stay in the drawing.
            If Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DELOBJ") > 0 Then Call ObjectErase(ActDbs, ObjDlts)
            ' Add returns fewer points than it was given when any point fails, and that shortfall
            ' triggers the message.
            If TorneTix.Points.Add(Points, True, "").Count < Points.Count Then
                Call EchoString(ActEdt, "DS> Error Creating One or More Points !!!", True)
            End If
            TRS.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Sorts the selection into leaders and free text, and groups the free text into clusters using
    ''' a bounding-box expansion scale. It builds a point at each leader's base point, using the
    ''' leader's own text or else the text of the cluster nearest its tip.
    ''' </summary>
    Public Sub ConvertLeaders()
        Call SetCommandHelp(ActEdt(), "")
        Dim Sec As String = "PntCnvLea"

        ' --- Setup Lea Filter ---
        Dim Filter As New List(Of TypedValue)
        With Filter
            .Add(New TypedValue(DxfCode.Start, "LEADER,MULTILEADER,MTEXT,TEXT"))
        End With
        Dim FltPRS As PromptSelectionResult
        Call EchoString(ActEdt(), "DS> Select Leaders & Additional Text/Mtext ...", True)
        Dim SlsFlt As New SelectionFilter(Filter.ToArray)
        FltPRS = ActEdt.GetSelection(SlsFlt)
        If FltPRS.Status <> PromptStatus.OK Then Exit Sub

        ' --- Set Cluster Scale Factor ---
        Dim Opt As New PromptDoubleOptions(vbCrLf & "DS> Bounding Box Expansion Scale:")
        ' The expansion scale defaults to the last saved value, or 0.75 the first time.
        Opt.DefaultValue = RegGetValue("C3DTools", Sec, "SclOpt", 0.75)
        Dim Rsp As PromptDoubleResult
        Rsp = ActEdt.GetDouble(Opt)
        If Rsp.Status <> PromptStatus.OK Then Exit Sub
        Call RegPutValue("C3DTools", Sec, "SclOpt", Rsp.Value)
        Dim CluFac As Double = Rsp.Value

        ' With As New, each of the two variables gets its own new list.
        Dim LeaderIds, AnnoIds As New List(Of ObjectId)
        Dim Points As New List(Of SurveyPoint)
        Using DbTRS As Transaction = ActDbs.TransactionManager.StartTransaction

            ' --- Parse ObjIds ---
            For Each ObjID As ObjectId In FltPRS.Value.GetObjectIds
                Dim BasEnt As Entity = ObjID.GetObject(OpenMode.ForRead)
                If TypeOf (BasEnt) Is Leader Then
                    Call LeaderIds.Add(ObjID)
                ElseIf TypeOf (BasEnt) Is MLeader Then
                    Call LeaderIds.Add(ObjID)
                ElseIf TypeOf (BasEnt) Is MText Then
                    Call AnnoIds.Add(ObjID)
                ElseIf TypeOf (BasEnt) Is DBText Then
                    Call AnnoIds.Add(ObjID)
                End If
            Next ObjID

            ' --- Remove Leader Annotations ---
            For Each LeaderID As ObjectId In LeaderIds
                Dim LeadEnt As Entity = LeaderID.GetObject(OpenMode.ForRead)
                If TypeOf (LeadEnt) Is Leader Then
                    Dim AnnoLea As Leader = LeadEnt
                    ' Text already attached to a Leader is removed from the free text, so it is
                    ' not clustered or used a second time by another leader.
                    If AnnoIds.Contains(AnnoLea.Annotation) Then Call AnnoIds.Remove(AnnoLea.Annotation)
                End If
            Next LeaderID

            ' --- Build Cluster Extents ---
            Dim StartTime As Date = Now
            Call EchoString(ActEdt(), "DS> Obtaining Text/Mtext Clusters ... ", False)
            Call GenSystem.DoEvents()
            ' Each cluster is a group of text ids. Locations gets one center per cluster in the
            ' same order, so an index into one list matches the other.
            Dim AnnoClusters As List(Of List(Of ObjectId)) = MultipleClusters(AnnoIds, CluFac)
            Dim Locations As New List(Of Point3d)
            For Each AnnoCluster As List(Of ObjectId) In AnnoClusters
                Dim AnnoExts As New Extents3d
                For Each AnnoId As ObjectId In AnnoCluster
                    Dim AnnoEnt As Entity = AnnoId.GetObject(OpenMode.ForRead)
                    Call AnnoExts.AddExtents(AnnoEnt.GeometricExtents)
                Next AnnoId
                Call Locations.Add(SupExtExtents3d.Center(AnnoExts))
            Next AnnoCluster
            Call EchoString(ActEdt, "DS> Obtaining Text/Mtext Clusters ... " & (Now.Subtract(StartTime).TotalSeconds).ToString("0.0000 Seconds"), True)
            Call GenSystem.DoEvents()

            ' --- Process Leaders ----
            For Each LeeID As ObjectId In LeaderIds
                Dim BasePoint As New Point3d
                Dim TipPoint As New Point3d
                Dim Desc As String = ""
                Dim LeadEnt As Entity = LeeID.GetObject(OpenMode.ForRead)
                If TypeOf (LeadEnt) Is Leader Then
                    Dim Lea As Leader = LeadEnt
                    BasePoint = SupExtLeader.BasePoint(Lea)
                    TipPoint = SupExtLeader.TipPoint(Lea)
                    Desc = GetText(Lea, False)
                ElseIf TypeOf (LeadEnt) Is MLeader Then
                    Dim Mld As MLeader = LeadEnt
                    BasePoint = SupExtLeader.BasePoint(Mld)
                    TipPoint = SupExtLeader.TipPoint(Mld)
                    Desc = GetText(Mld, False)
                End If

                ' --- Find Closest Cluster If necessary ---
                If Desc.IsInvalid Then
                    Dim ClstClsIdx As Integer = -1, ClstClsDst As Double = Double.MaxValue, ClsTmp As Double
                    For Idx As Integer = 0 To AnnoClusters.Count - 1
                        ClsTmp = Distance(TipPoint, Locations.Item(Idx), False)
                        If ClsTmp < ClstClsDst Then
                            ClstClsDst = ClsTmp : ClstClsIdx = Idx
                        End If
                    Next Idx
                    If ClstClsIdx > -1 Then
                        ' --- Add Text Content ---
                        Dim ClsAnnoIds As List(Of ObjectId) = AnnoClusters.Item(ClstClsIdx)

                        For Each Anno As ObjectId In ClsAnnoIds
                            Dim TextEnt As Entity = Anno.GetObject(OpenMode.ForRead)
                            ' Cluster texts are joined with vbCr so that the split below treats
                            ' each one as its own line.
                            Desc &= IIf(Desc.IsValid, vbCr, "")
                            Desc &= GetText(TextEnt, False)
                        Next Anno

                    End If
                End If

                ' --- Build Point ---
                If BasePoint.IsValid Then
                    Dim SurPnt As New SurveyPoint
                    SurPnt.Point = "<Auto>"
                    SurPnt.Location = BasePoint
                    If Desc.IsValid Then
                        Dim Lines As New List(Of String)(Desc.Split(vbCr))
                        For Each Line As String In Lines
                            ' Lines starting with N= or E= are skipped, because the location comes
                            ' from the base point.
                            If Not Line.Trim.StartsWith("N=") AndAlso Not Line.Trim.StartsWith("E=") Then
                                If Line.Trim.ToUpper.StartsWith("ELEV") Then
                                    ' Lines starting with ELEV set the elevation from the number
                                    ' left after stripping non-numeric characters.
                                    SurPnt.Location.SetElevAbsolute(DotNetSupp.GenStrings.ToDouble(DotNetSupp.GenStrings.StripNonNumber(Line, True)))
                                Else
                                    Dim NmrTxt As String = DotNetSupp.GenStrings.Numbers(Line)
                                    If IsNumeric(NmrTxt) Then
                                        ' When the digits taken from a line form a number, one
                                        ' with a dot sets the elevation and one without makes the
                                        ' whole line the point number. For example, 1005 becomes
                                        ' the number and 12.50 the elevation.
                                        If NmrTxt.Contains(".") Then
                                            SurPnt.Location.SetElevAbsolute(DotNetSupp.GenStrings.ToDouble(NmrTxt))
                                        Else
                                            SurPnt.Point = Line
                                        End If
                                    End If
                                    ' Every line that does not start with ELEV, N= or E=
                                    ' overwrites RawDescription, so the last such line becomes the
                                    ' description.
                                    SurPnt.RawDescription = Line
                                End If
                            End If
                        Next Line
                    End If
                    Call Points.Add(SurPnt)
                End If


            Next LeeID
            Call EchoString(ActEdt, "DS> Posting Points to Drawing ... ", False)
            Call GenSystem.DoEvents()
            ' The collected points are passed to PointList.Audit before they are posted to the
            ' drawing.
            Call PointList.Audit(Points)
            Call TorneTix.Points.Add(Points, False, "")
            Call EchoString(ActEdt, "DS> Posting Points to Drawing ... Done.", True)
            Call GenSystem.DoEvents()
            DbTRS.Commit()
        End Using
     
    End Sub

End Module
