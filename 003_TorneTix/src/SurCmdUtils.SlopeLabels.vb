' Implements a slope label command for Civil 3D surfaces. The user picks a TIN or grid surface and
' then an option keyword, and one branch of a single Select Case creates, converts, exports,
' imports, lists, reports or restyles slope labels tied to that surface. All branches run inside
' one transaction on the active drawing's database, committed at the end, so every
' ObjectId.GetObject call in the branches works against that same top transaction. The option,
' increment, interval and offsets last used are read from registry values as defaults and written
' back after a successful prompt. Notices about labels from other surfaces are gathered in one
' message string and echoed after the transaction has closed.
Imports Autodesk
Imports DotNetSupp

Partial Public Module SurCmdUtils
#Region "Surface Commands - Utilities"
    '**********************************************************
    '                 Surface Add Slope Labels
    '**********************************************************
    Public Sub SlopeLabels()
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        'Select Surface
        Dim PE1 As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbLf & "DS> Select Surface: ")
        PE1.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' The True argument asks for an exact class match, so only TinSurface and GridSurface
        ' objects themselves are accepted. These are also the only two classes the HIGH/LOW branch
        ' knows how to scan.
        PE1.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.TinSurface), True)
        PE1.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.GridSurface), True)
        Dim PR1 As Autodesk.AutoCAD.EditorInput.PromptEntityResult = SupExtEditor.ActEdt.GetEntity(PE1)
        ' A cancelled or missed surface pick leaves before any transaction is started, so there is
        ' nothing to roll back.
        If PR1.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Sub
        Dim Msg As String = ""
        ' One-slot filter array, filled in only by the CONVERT branch with its list of accepted
        ' DXF start names.
        Dim FLT(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
        ' OID is the surface id that every created label is attached to. It is also the id that
        ' FeatureId of existing labels is compared against in EXPORT, LIST, REPORT and STYLES.
        Dim OID As Autodesk.AutoCAD.DatabaseServices.ObjectId = PR1.ObjectId
        With Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            ' One transaction covers all branches. The ObjectId.GetObject calls further down open
            ' no transaction of their own and rely on this one being the top transaction. It is
            ' committed at the end even when a branch leaves early through Exit Select.
            Using TR As Autodesk.AutoCAD.DatabaseServices.Transaction = .TransactionManager.StartTransaction
                ' The surface is only read here. Slopes and elevations are sampled from it with
                ' FindSlopeAtXY and FindElevationAtXY, its triangles or cells are scanned, and its
                ' Name feeds messages and grid titles.
                Dim SDF As Autodesk.Civil.DatabaseServices.Surface = TR.GetObject(OID, AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim Kws As New Autodesk.AutoCAD.EditorInput.PromptKeywordOptions(vbLf & "DS> Option:")
                Kws.Keywords.Add("Add")
                Kws.Keywords.Add("Convert")
                Kws.Keywords.Add("Export")
                Kws.Keywords.Add("High")
                Kws.Keywords.Add("Import")
                Kws.Keywords.Add("List")
                ' The capital letter in a keyword marks what the user may type as a shortcut. List
                ' already takes L, so this one is entered with W, and its StringResult upper-cases
                ' to LOW for the Select Case below.
                Kws.Keywords.Add("loW")
                Kws.Keywords.Add("Offset")
                Kws.Keywords.Add("Report")
                Kws.Keywords.Add("Styles")
                ' The option chosen last time is offered as the default. The registry read falls
                ' back to Add on first use, and the value is rewritten below after every
                ' successful pick.
                Kws.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "SurSlpLab", "PriOpt", "Add")
                Dim kwr As Autodesk.AutoCAD.EditorInput.PromptResult = SupExtEditor.ActEdt.GetKeywords(Kws)
                ' If the keyword prompt is cancelled no branch runs, but the transaction is still
                ' committed with no changes.
                If kwr.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                    'Registry Folder
                    DotNetSupp.GenRegistry.RegPutValue("C3DTools", "SurSlpLab", "PriOpt", kwr.StringResult)
                    ' Matching on the upper-cased keyword makes the branch choice independent of
                    ' the mixed case used when the keywords were added.
                    Select Case kwr.StringResult.ToUpper
                        Case "ADD"
                            '------------------------------------------------------------------
                            'Locate Slope Labels making sure they have the current entity name
                            '------------------------------------------------------------------
                            'Make openable entities...
                            'Select Level 2 Points...
                            Dim SSor As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection
                            ' The selection is unfiltered, so any entity type can be picked.
                            ' Turning each entity into points is left entirely to
                            ' SupExtEntity.Points.
                            If SSor.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Select
                            'Elevation...
                            Dim Dis As New Autodesk.AutoCAD.EditorInput.PromptDistanceOptions(vbCrLf & "DS> Increment Distance (0.0 for Vertices)")
                            Dis.AllowZero = True 'User may just want 2D shot text
                            Dis.AllowNegative = False
                            Dis.AllowNone = True
                            'Initial Value
                            Dis.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "SurElvLab", "AddInc", 0.0)
                            ' The last increment is offered as the default. It is stored under the
                            ' SurElvLab key group rather than SurSlpLab, which the other options
                            ' of this command use.
                            Dim DisRes As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(Dis)
                            If DisRes.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Select
                            Dim Pts As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                            Dim Inc As Double = DisRes.Value
                            ' The increment is saved only after the prompt succeeded, so a
                            ' cancelled prompt keeps the previous default.
                            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "SurElvLab", "AddInc", Inc)
                            'Get all entities as a single set of points
                            Dim ObjIDs As New AutoCAD.DatabaseServices.ObjectIdCollection(SSor.Value.GetObjectIds)
                            ' Points from all selected entities are pooled into Pts. Each entity
                            ' contributes whatever list SupExtEntity.Points returns for it at the
                            ' chosen increment; per the prompt text, 0.0 asks for vertices.
                            For Each ObjID As AutoCAD.DatabaseServices.ObjectId In ObjIDs
                                Dim SDE As AutoCAD.DatabaseServices.Entity = ObjID.GetObject(AutoCAD.DatabaseServices.OpenMode.ForRead)
                                Dim LP3 As List(Of Autodesk.AutoCAD.Geometry.Point3d) = SupExtEntity.Points(SDE, Inc)
                                Pts.AddRange(LP3.ToArray)
                            Next
                            'Now we have our points ... 
                            Call SupExtPoint3d.PurgeDups(Pts, False)
                            ' Pts has been passed through PurgeDups before this loop. Each
                            ' remaining point gets one single-point label at its XY position,
                            ' since To2D drops the Z.
                            For Each P3 As AutoCAD.Geometry.Point3d In Pts
                                Autodesk.Civil.DatabaseServices.SurfaceSlopeLabel.Create(OID, SupExtPoint3d.To2D(P3))
                            Next
                        ' CONVERT turns existing drawing objects into slope labels. Each selected
                        ' block insert, line, point, text, COGO point or leader gives one or two
                        ' label points, and leaders are also paired with nearby MText whose number
                        ' matches a surface slope.
                        Case "CONVERT"
                            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")
                            ' A single TypedValue holding comma-separated DXF names accepts any of
                            ' the listed entity types.
                            FLT.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.Start, "AECC_COGO_POINT,INSERT,LEADER,LINE,POINT,TEXT"), 0)
                            Dim SF As New Autodesk.AutoCAD.EditorInput.SelectionFilter(FLT)
                            Dim PSR As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SF)
                            If PSR.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Select
                            ' Ids collected here are erased together after the loop. Matched
                            ' MTexts are always included, and each source object is added as well
                            ' when DELOBJ is non-zero.
                            Dim ObjIdsToDel As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
                            Dim MTextIds As New List(Of AutoCAD.DatabaseServices.ObjectId)
                            '------------------------------------------------------------------------------
                            'Collect the Labels around existing MTexts to avoid duplicates (terrain model)
                            '------------------------------------------------------------------------------
                            'Just Grab Layer Text ... allows user to add decoy text, erase when done...
                            Dim smFlt As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
                            smFlt.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.Start, "MTEXT"))
                            Dim MF As New Autodesk.AutoCAD.EditorInput.SelectionFilter(smFlt.ToArray)
                            ' SelectAll scans the whole drawing, not the user's selection, so a
                            ' leader can pair with MText the user never picked. If the drawing
                            ' holds no MText, leaders produce no label at all.
                            Dim ALL As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(MF)
                            If ALL.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                                MTextIds.AddRange(ALL.Value.GetObjectIds)
                            End If
                            ' DELOBJ is the AutoCAD system variable for keeping or deleting source
                            ' geometry. Any value other than 0 is read as delete, so only a value
                            ' of 0 keeps the source objects.
                            Dim PerObj As Boolean = IIf(AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DELOBJ") = 0, False, True)
                            '--------------------------------
                            'Now filter those on the label...
                            '--------------------------------
                            For Each ObjID As AutoCAD.DatabaseServices.ObjectId In PSR.Value.GetObjectIds
                                Dim LP2 As New List(Of Autodesk.AutoCAD.Geometry.Point2d)
                                ' Opened for write because the object may be queued for erasing.
                                ' The erase itself happens later, through
                                ' SupExtDatabase.ObjectErase, after all labels are made.
                                Dim SDE As AutoCAD.DatabaseServices.Entity = TR.GetObject(ObjID, AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                If TypeOf SDE Is AutoCAD.DatabaseServices.BlockReference Then
                                    'Will delete block ... not saving ... 
                                    Dim CBR As AutoCAD.DatabaseServices.BlockReference = SDE
                                    ' A block reference yields one point, its insertion position,
                                    ' so it becomes a single-point label.
                                    LP2.Add(SupExtPoint3d.To2D(CBR.Position))
                                ElseIf TypeOf SDE Is AutoCAD.DatabaseServices.Leader Then
                                    'OK ... grab the leader points and make label insert...
                                    If MTextIds.Count > 0 Then
                                        ' Leaders are only considered when the drawing holds
                                        ' MText. Nearby MText is measured against the midpoint
                                        ' between the leader's start and end points.
                                        Dim LDR As AutoCAD.DatabaseServices.Leader = SDE
                                        Dim StaP3 As Autodesk.AutoCAD.Geometry.Point3d = LDR.StartPoint
                                        Dim EndP3 As Autodesk.AutoCAD.Geometry.Point3d = LDR.EndPoint
                                        Dim HalP3 As Autodesk.AutoCAD.Geometry.Point3d = SupExtPoint3d.HalfWayTo(StaP3, EndP3)
                                        Dim MTxtId As AutoCAD.DatabaseServices.ObjectId = AutoCAD.DatabaseServices.ObjectId.Null
                                        'Does leader equate to an mtext ...?
                                        For Each MTID As AutoCAD.DatabaseServices.ObjectId In MTextIds
                                            Dim TXT As AutoCAD.DatabaseServices.MText = MTID.GetObject(AutoCAD.DatabaseServices.OpenMode.ForRead)
                                            'MTEXT...
                                            If TXT.LayerId = LDR.LayerId Then
                                                'Found at Close to leader...
                                                Dim DiT As Double = SupExtMath.Distance(HalP3, TXT.Location, False)
                                                ' A candidate must be on the leader's layer and lie
                                                ' closer to the leader midpoint than its own text
                                                ' height. For example, text 2.0 high counts only
                                                ' when its location is within 2.0 units of the
                                                ' midpoint.
                                                If DiT < TXT.TextHeight Then
                                                    'Coordinate value ... [suggests something]
                                                    Dim CrdVal As String = TXT.Text.Replace("%", String.Empty)
                                                    Dim CrdSlp As Double = GenStrings.ToDouble(CrdVal)
                                                    ' The surface slope at the leader midpoint is scaled
                                                    ' to percent. A surface slope of 0.0254 becomes
                                                    ' 2.54, which is within 0.1 of a text value of 2.5
                                                    ' and so passes the first test below.
                                                    Dim SlpVal As Double = GenDouble.MultiplyBy(SDF.FindSlopeAtXY(HalP3.X, HalP3.Y), 100.0)
                                                    'Slope Value at Leader Midpoint ... [Slope mtext probably]
                                                    Call SupExtPoint3d.SetElevAbsolute(StaP3, SDF.FindElevationAtXY(StaP3.X, StaP3.Y))
                                                    Call SupExtPoint3d.SetElevAbsolute(EndP3, SDF.FindElevationAtXY(EndP3.X, EndP3.Y))
                                                    Dim DirSlp As Double = GenDouble.MultiplyBy(SupExtPoint3d.SlopeTo(StaP3, EndP3), 100.0)
                                                    '----------------------------------------------------------------------------
                                                    'Ok ... looks pretty viable ... change leader to slope label
                                                    '----------------------------------------------------------------------------
                                                    If DotNetSupp.GenDouble.FuzzEqual(CrdSlp, SlpVal, 0.1) Then
                                                        'End Point Grade ...
                                                        MTxtId = TXT.ObjectId
                                                        ' A match with the midpoint slope makes a
                                                        ' single-point label at the midpoint. The MText is
                                                        ' queued for erasing because the label takes its
                                                        ' place.
                                                        ObjIdsToDel.Add(TXT.ObjectId)
                                                        LP2.Add(SupExtPoint3d.To2D(HalP3))
                                                    ElseIf DotNetSupp.GenDouble.FuzzEqual(CrdSlp, DirSlp, 0.1) Then
                                                        'Directional Grade ...
                                                        'Slope Arrow ... remove existing MTexts for text ...
                                                        MTxtId = TXT.ObjectId
                                                        ' A match with the directional slope makes a
                                                        ' two-point label from the leader's end point to its
                                                        ' start point instead. The MText is queued for
                                                        ' erasing here as well.
                                                        ObjIdsToDel.Add(TXT.ObjectId)
                                                        LP2.Add(SupExtPoint3d.To2D(EndP3))
                                                        LP2.Add(SupExtPoint3d.To2D(StaP3))
                                                    End If
                                                    ' The search stops at the first same-layer MText
                                                    ' near the midpoint, whether or not its value
                                                    ' matched either slope. A non-matching one leaves
                                                    ' MTxtId null, so the leader falls back to its own
                                                    ' two points below.
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        ' A matched MText is dropped from the candidate list, so
                                        ' no later leader can pair with it and queue it a second
                                        ' time.
                                        If MTxtId.IsValid Then
                                            MTextIds.Remove(MTxtId)
                                        Else
                                            '-------------------------------------------------------------
                                            'Maybe just want leader points ... for simple click creation...
                                            '-------------------------------------------------------------
                                            LP2.Add(SupExtPoint3d.To2D(EndP3))
                                            LP2.Add(SupExtPoint3d.To2D(StaP3))
                                        End If
                                    End If
                                ElseIf TypeOf SDE Is AutoCAD.DatabaseServices.Line Then
                                    ' Lines give a two-point label from start to end, so the label
                                    ' arrow follows the line's drawn direction.
                                    Dim LNE As AutoCAD.DatabaseServices.Line = SDE
                                    LP2.Add(SupExtPoint3d.To2D(LNE.StartPoint))
                                    LP2.Add(SupExtPoint3d.To2D(LNE.EndPoint))
                                ElseIf TypeOf SDE Is AutoCAD.DatabaseServices.MText Then
                                    Dim TXT As AutoCAD.DatabaseServices.MText = SDE
                                    LP2.Add(SupExtPoint3d.To2D(TXT.Location))
                                ElseIf TypeOf SDE Is AutoCAD.DatabaseServices.DBPoint Then
                                    ' Points and single-line text each give one label point; To2D
                                    ' drops their elevation.
                                    Dim PNT As AutoCAD.DatabaseServices.DBPoint = SDE
                                    LP2.Add(SupExtPoint3d.To2D(PNT.Position))
                                ElseIf TypeOf SDE Is AutoCAD.DatabaseServices.DBText Then
                                    Dim TXT As AutoCAD.DatabaseServices.DBText = SDE
                                    LP2.Add(SupExtPoint3d.To2D(TXT.Position))
                                ElseIf TypeOf SDE Is Autodesk.Civil.DatabaseServices.CogoPoint Then
                                    'PURELY FOR VISUAL ASSISTANCE
                                    Dim CPT As Autodesk.Civil.DatabaseServices.CogoPoint = TR.GetObject(ObjID, AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                    'Omitting Elevation
                                    LP2.Add(New Autodesk.AutoCAD.Geometry.Point2d(CPT.Easting, CPT.Northing))
                                End If
                                ' The number of collected points picks the label kind. Zero
                                ' points, as from a leader when the drawing has no MText, creates
                                ' nothing.
                                Select Case LP2.Count
                                    Case 1
                                        'Add Single Slope Label (Shot Text)
                                        Autodesk.Civil.DatabaseServices.SurfaceSlopeLabel.Create(OID, LP2(0))
                                    Case 2
                                        'Add Arrow Slope Label (Direction Slope)
                                        Autodesk.Civil.DatabaseServices.SurfaceSlopeLabel.Create(OID, LP2(0), LP2(1))
                                End Select
                                ' Queuing the source for erase depends only on DELOBJ, not on
                                ' whether LP2 produced a label.
                                If PerObj Then ObjIdsToDel.Add(ObjID)
                            Next
                            ' Erasing is done in one call after the loop, over the collected list.
                            ' When DELOBJ is 0 and no leader matched, the list is empty.
                            Call SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, ObjIdsToDel)
                        ' EXPORT writes the selected labels of the chosen surface to a .dtz table
                        ' file, which the fifth filter of the IMPORT dialog reads back.
                        Case "EXPORT"
                            '------------------------------
                            'Simply export a list of labels
                            '------------------------------
                            Dim smFlt(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
                            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Slope Labels ...")
                            ' The filter limits the selection to slope label entities by DXF name.
                            ' Labels of any surface can still be picked; they are sorted out by
                            ' FeatureId below.
                            smFlt.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.Start, "AECC_SURFACE_SLOPE_LABEL"), 0)
                            Dim MF As New Autodesk.AutoCAD.EditorInput.SelectionFilter(smFlt)
                            Dim ALL As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(MF)
                            If ALL.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Select
                            Using SFD As New Windows.Forms.SaveFileDialog
                                SFD.Filter = "Data Table Zip (*.dtz)|*.dtz"
                                SFD.Title = "Specify Output File"
                                ' The suggested file name is the drawing's full path with its
                                ' extension changed, so Site.dwg proposes Site.dtz in the same
                                ' folder.
                                SFD.FileName = IO.Path.ChangeExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt), ".dtz")
                                If SFD.ShowDialog = Windows.Forms.DialogResult.OK Then
                                    Dim DTB As New DataTable
                                    ' The table name is the tag IMPORT compares against; a table
                                    ' saved under any other name is not loaded as labels there.
                                    DTB.TableName = "AlreMexSlopeLabels8.0"
                                    ' Columns hold the point count, the primary and secondary
                                    ' north/east coordinates, and the style name.
                                    DTB.Columns.Add("NumPts", GetType(System.Int32))
                                    DTB.Columns.Add("PriNor", GetType(System.Double))
                                    DTB.Columns.Add("PriEas", GetType(System.Double))
                                    DTB.Columns.Add("SecNor", GetType(System.Double))
                                    DTB.Columns.Add("SecEas", GetType(System.Double))
                                    DTB.Columns.Add("StyNam", GetType(System.String))
                                    For Each ObjID As AutoCAD.DatabaseServices.ObjectId In ALL.Value.GetObjectIds
                                        Dim SLR As DataRow = DTB.NewRow
                                        'Only for this one surface...
                                        Dim SSL As Autodesk.Civil.DatabaseServices.SurfaceSlopeLabel = ObjID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                        ' Labels from other surfaces are not written. They only
                                        ' set the message shown after the command.
                                        If SSL.FeatureId = OID Then
                                            ' Location is the label's first point. Y is stored as
                                            ' north and X as east, which matches how IMPORT
                                            ' rebuilds each Point2d from east and north.
                                            SLR.Item("PriNor") = SSL.Location.Y
                                            SLR.Item("PriEas") = SSL.Location.X
                                            If SSL.SlopeLabelType = Autodesk.Civil.DatabaseServices.SurfaceSlopeLabelType.OnePoint Then
                                                ' Single-point rows carry 0.0 in the secondary
                                                ' columns; IMPORT reads those columns only when
                                                ' NumPts is 2.
                                                SLR.Item("NumPts") = 1
                                                SLR.Item("SecNor") = 0.0
                                                SLR.Item("SecEas") = 0.0
                                            ElseIf SSL.SlopeLabelType = Autodesk.Civil.DatabaseServices.SurfaceSlopeLabelType.TwoPoints Then
                                                SLR.Item("NumPts") = 2
                                                SLR.Item("SecNor") = SSL.Location2.Y
                                                SLR.Item("SecEas") = SSL.Location2.X
                                            End If
                                            ' The style is stored by name only. The importing
                                            ' drawing must hold a slope label style of the same
                                            ' name for it to be reapplied.
                                            SLR.Item("StyNam") = SSL.StyleName
                                            DTB.Rows.Add(SLR)
                                        Else
                                            Msg = "DS> One or more labels did not belong to the selected surface."
                                        End If
                                    Next
                                    ' The table is written only when the dialog was confirmed, and
                                    ' it is saved even if no selected label belonged to the
                                    ' surface and no row was added.
                                    Call GenDataTable.SaveData(DTB, SFD.FileName)
                                End If
                            End Using
                        ' HIGH and LOW scan every triangle or grid cell, find the largest or
                        ' smallest slope value, and place a single-point label at each face centre
                        ' whose slope equals that extreme.
                        Case "HIGH", "LOW"
                            Dim ElvSet As Double = 0.0
                            Dim EleLst As New List(Of Double)
                            Dim P3dLst As New List(Of KeyValuePair(Of Autodesk.AutoCAD.Geometry.Point3d, Double))
                            '-------------------------------------------------------------------------------------
                            'MODIFICATION 20-JUN-2015 Support for Grid Surfaces...
                            '-------------------------------------------------------------------------------------
                            'Update => User Choice ELEVATION or SLOPE
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating Surface [" & SDF.Name & "] ...", False)
                            DotNetSupp.GenSystem.DoEvents() 'Allow Screen Repaint
                            ' The surface's runtime type name, as returned by
                            ' GenStrings.SplitLast, picks the scan. A surface of any other class
                            ' adds nothing to either list.
                            Select Case GenStrings.SplitLast(SDF.GetType.ToString, "")
                                Case "TinSurface"
                                    Dim TIN As Autodesk.Civil.DatabaseServices.TinSurface = SDF
                                    For Each TRI As Autodesk.Civil.DatabaseServices.TinSurfaceTriangle In TIN.Triangles
                                        Dim V1 As AutoCAD.Geometry.Point3d = TRI.Vertex1.Location
                                        Dim V2 As AutoCAD.Geometry.Point3d = TRI.Vertex2.Location
                                        Dim V3 As AutoCAD.Geometry.Point3d = TRI.Vertex3.Location
                                        ' Each TIN triangle becomes a Triangle built from its
                                        ' three vertex locations. Its Slope is stored in EleLst
                                        ' for the min/max search and, paired with its Centroid, in
                                        ' P3dLst for placing labels.
                                        Dim TPP As New Triangle(V1, V2, V3, 0)
                                        Dim Slp As Double = TPP.Slope
                                        Dim P3d As Autodesk.AutoCAD.Geometry.Point3d = TPP.Centroid
                                        EleLst.Add(Slp)
                                        P3dLst.Add(New KeyValuePair(Of AutoCAD.Geometry.Point3d, Double)(P3d, Slp))
                                    Next
                                Case "GridSurface"
                                    'Each Cell is split into two triangles
                                    Dim Grd As Autodesk.Civil.DatabaseServices.GridSurface = SDF
                                    For Each Cel As Autodesk.Civil.DatabaseServices.GridSurfaceCell In Grd.Cells
                                        ' Cells whose IsValid is False add no entry to either
                                        ' list.
                                        If Cel.IsValid Then
                                            Dim P3d(3) As Autodesk.AutoCAD.Geometry.Point3d
                                            P3d(0) = Cel.BottomLeftVertex.Location ' A
                                            P3d(1) = Cel.TopLeftVertex.Location ' B
                                            P3d(2) = Cel.TopRightVertex.Location ' C
                                            P3d(3) = Cel.BottomRightVertex.Location ' D
                                            ' The cell is split along its A–C diagonal into
                                            ' triangles A-B-C and C-D-A, and the two slopes are
                                            ' averaged. For example, slopes 0.04 and 0.06 give
                                            ' 0.05 for the cell.
                                            Dim Tr1 As New Triangle(P3d(0), P3d(1), P3d(2), 0)
                                            Dim Tr2 As New Triangle(P3d(2), P3d(3), P3d(0), 0)
                                            Dim Sl1 As Double = Tr1.Slope
                                            Dim Sl2 As Double = Tr2.Slope
                                            Dim Slp As Double = (Sl1 + Sl2) / 2.0
                                            EleLst.Add(Slp)
                                            Dim Lst As New List(Of Autodesk.AutoCAD.Geometry.Point3d)(P3d)
                                            ' A cell's label point is the average of its four
                                            ' corners, computed by SupExtPoint3d.Centroid with the
                                            ' Average method.
                                            Dim P2d As Autodesk.AutoCAD.Geometry.Point3d = SupExtPoint3d.Centroid(Lst, SupExtPoint3d.CentroidMethod.Average)
                                            P3dLst.Add(New System.Collections.Generic.KeyValuePair(Of Autodesk.AutoCAD.Geometry.Point3d, Double)(P2d, Slp))
                                        End If
                                    Next
                            End Select
                            ' ElvSet holds the extreme slope, not an elevation. Because the
                            ' keyword is upper-cased, typing W for loW lands in this test.
                            If kwr.StringResult.ToUpper = "LOW" Then
                                ElvSet = DotNetSupp.GenDouble.Minimum(EleLst)
                            ElseIf kwr.StringResult.ToUpper = "HIGH" Then
                                ElvSet = DotNetSupp.GenDouble.Maximum(EleLst)
                            End If
                            Dim P3DEle As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                            For Each GSH As KeyValuePair(Of AutoCAD.Geometry.Point3d, Double) In P3dLst
                                ' Every face whose slope is within 1e-8 of the extreme is kept, so
                                ' ties give several labels. For example, two triangles both at
                                ' 0.35, when 0.35 is the maximum, give two labels.
                                If DotNetSupp.GenDouble.FuzzEqual(GSH.Value, ElvSet, 0.00000001) Then P3DEle.Add(GSH.Key)
                            Next
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating Surface [" & SDF.Name & "] ... Done", True)
                            For Each P3D As Autodesk.AutoCAD.Geometry.Point3d In P3DEle
                                ' Only the XY of each centre is used. Each creation is echoed with
                                ' its coordinates to two decimals, and a total is echoed after the
                                ' loop.
                                Autodesk.Civil.DatabaseServices.SurfaceSlopeLabel.Create(OID, SupExtPoint3d.To2D(P3D))
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Label added at [" & SupExtPoint3d.ToStringXY(P3D, "F2") & "].", True)
                            Next
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of [" & P3DEle.Count.ToString & "] ... Labels Added.", True)
                        ' IMPORT creates labels on the chosen surface, either from a .dtz table
                        ' written by EXPORT or from a plain text file of coordinates. The dialog
                        ' filter active when the file is chosen decides which.
                        Case "IMPORT"
                            Dim Snam As String
                            Dim Eas As Double, Nor As Double, Elv As Double
                            'Read File ... Write Labels
                            Using odg As New Windows.Forms.OpenFileDialog
                                odg.Filter = "Ascii X,Y,Z File|*.asc;*.csv;*.txt|Ascii X Y Z File|*.asc;*.csv;*.txt|" & _
                                             "Ascii Y,X,Z File|*.asc;*.csv;*.txt|Ascii Y X Z File|*.asc;*.csv;*.txt|" & _
                                             "Data Table Zip (*.dtz)|*.dtz"
                                ' The fifth filter, the .dtz table, is preselected. FilterIndex is
                                ' 1-based, and after the dialog it holds the filter the user ended
                                ' on, which the code below branches on.
                                odg.FilterIndex = 5
                                If odg.ShowDialog = Windows.Forms.DialogResult.OK Then
                                    Snam = odg.FileName
                                    If odg.FilterIndex = 5 Then
                                        'MASS LOAD SCENARIO
                                        Dim CivilDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
                                        ' Style names are looked up in the dictionary returned by
                                        ' CivCommon.SurfaceSlopeLabelDictionary, so a stored name
                                        ' can be turned back into a style id.
                                        Dim Dic As Dictionary(Of String, AutoCAD.DatabaseServices.ObjectId) = CivCommon.SurfaceSlopeLabelDictionary(CivilDoc)
                                        Dim DTB As New DataTable
                                        ' Loaded rows are used only when the table name equals the
                                        ' tag EXPORT writes. Any other table is passed over
                                        ' without a message.
                                        Call GenDataTable.LoadData(DTB, odg.FileName)
                                        'Check For AlreMex Slope Labels ... 8.0 ... is the code for including the STYLE NAME
                                        If DTB.TableName = "AlreMexSlopeLabels8.0" Then
                                            'Initialisation ...
                                            For Each SLR As DataRow In DTB.Rows
                                                Dim SID As AutoCAD.DatabaseServices.ObjectId = AutoCAD.DatabaseServices.ObjectId.Null
                                                ' NumPts decides the label kind: 1 gives a
                                                ' single-point label at the primary point, and 2
                                                ' gives a two-point label from the primary to the
                                                ' secondary point. Each Point2d takes east as X and
                                                ' north as Y.
                                                If SLR("NumPts") = 1 Then
                                                    Dim P2d As New Autodesk.AutoCAD.Geometry.Point2d(SLR("PriEas"), SLR("PriNor"))
                                                    SID = Autodesk.Civil.DatabaseServices.SurfaceSlopeLabel.Create(OID, P2d)
                                                ElseIf SLR("NumPts") = 2 Then
                                                    Dim PI1 As New Autodesk.AutoCAD.Geometry.Point2d(SLR("PriEas"), SLR("PriNor"))
                                                    Dim PI2 As New Autodesk.AutoCAD.Geometry.Point2d(SLR("SecEas"), SLR("SecNor"))
                                                    SID = Autodesk.Civil.DatabaseServices.SurfaceSlopeLabel.Create(OID, PI1, PI2)
                                                End If
                                                ' When the row's style name exists in the drawing,
                                                ' the new label is opened and given that style;
                                                ' otherwise it keeps the style it was created with.
                                                ' Every imported label is attached to OID, whatever
                                                ' surface it was exported from.
                                                If Dic.ContainsKey(SLR("StyNam")) Then
                                                    Dim SSL As Autodesk.Civil.DatabaseServices.SurfaceSlopeLabel = SID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                                    SSL.StyleId = Dic.Item(SLR("StyNam"))
                                                End If
                                            Next
                                        End If
                                    Else
                                        ' Text files are read line by line with the system default
                                        ' encoding until Peek reports no more characters.
                                        Using SR As New IO.StreamReader(Snam, System.Text.Encoding.Default)
                                            Do Until SR.Peek < 0
                                                Dim D1 As String = SR.ReadLine
                                                Dim L1 As New List(Of String)
                                                Select Case odg.FilterIndex
                                                    Case 1, 3 '[comma sep] x, y, z
                                                        L1.AddRange(D1.Split(","c))
                                                    Case 2, 4 '[space or tab sep] x y z
                                                        ' For space- or tab-separated files, tabs become
                                                        ' spaces and GenStrings.StripDouble is applied
                                                        ' before the line is split on single spaces.
                                                        D1 = GenStrings.StripDouble(D1.Replace(ControlChars.Tab, " "))
                                                        L1.AddRange(D1.Split(" "c))
                                                End Select
                                                ' Only lines with exactly three numeric fields make labels.
                                                ' Other lines are passed over.
                                                If L1.Count = 3 AndAlso IsNumeric(L1(0)) AndAlso IsNumeric(L1(1)) AndAlso IsNumeric(L1(2)) Then
                                                    Select Case odg.FilterIndex
                                                        Case 1, 2 '3D x,y,z point
                                                            Nor = L1(1)
                                                            Eas = L1(0)
                                                        Case 3, 4 '3D y,x,z point
                                                            Nor = L1(0)
                                                            Eas = L1(1)
                                                    End Select
                                                    ' The third value is read as an elevation, but the
                                                    ' label is placed from east and north only.
                                                    Elv = L1(2)
                                                    Dim PT2 As New Autodesk.AutoCAD.Geometry.Point2d(Eas, Nor)
                                                    Dim ID2 As AutoCAD.DatabaseServices.ObjectId = Autodesk.Civil.DatabaseServices.SurfaceSlopeLabel.Create(OID, PT2)
                                                End If
                                            Loop
                                            SR.Close()
                                        End Using
                                    End If
                                End If
                            End Using
                        ' LIST shows the selected labels of the chosen surface in a grid, with
                        ' their coordinates, a slope value followed by a percent sign, and the
                        ' style name.
                        Case "LIST"
                            '------------------------------
                            'Simply list the labels
                            '------------------------------
                            Dim smFlt(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
                            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Slope Labels ...")
                            smFlt.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.Start, "AECC_SURFACE_SLOPE_LABEL"), 0)
                            Dim MF As New Autodesk.AutoCAD.EditorInput.SelectionFilter(smFlt)
                            Dim ALL As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(MF)
                            If ALL.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Select
                            ' Doubles becomes True once any two-point label is listed. It decides
                            ' below whether the secondary coordinate columns are kept.
                            Dim Doubles As Boolean = False
                            Using DGV As New Windows.Forms.DataGridView
                                DGV.AllowUserToAddRows = False
                                DGV.RowHeadersVisible = False
                                DGV.Columns.Add("COL001", "PriNorth")
                                DGV.Columns.Add("COL002", "PriEast")
                                DGV.Columns.Add("COL003", "SecNorth")
                                DGV.Columns.Add("COL004", "SecEast")
                                DGV.Columns.Add("COL005", "Slope")
                                DGV.Columns.Add("COL006", "Style")
                                ' Tag carries a title built from the surface name and is handed
                                ' along with the grid to SupExtDataGrid.PromptOutput.
                                DGV.Tag = SDF.Name & " Slope Labels"
                                For Each ObjID As AutoCAD.DatabaseServices.ObjectId In ALL.Value.GetObjectIds
                                    Dim SSL As Autodesk.Civil.DatabaseServices.SurfaceSlopeLabel = ObjID.GetObject(AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                    If SSL.FeatureId = OID Then
                                        ' The slope comes from Surfaces.SlopeOf and is made
                                        ' positive with Math.Abs, so rising and falling grades of
                                        ' the same size show alike. Format 00.00 pads and rounds,
                                        ' so 3.456 shows as 03.46%.
                                        Dim Sln As Double = Math.Abs(Surfaces.SlopeOf(SDF, SSL, -1))
                                        If SSL.SlopeLabelType = Autodesk.Civil.DatabaseServices.SurfaceSlopeLabelType.OnePoint Then
                                            DGV.Rows.Add(SSL.Location.Y.ToString("F2"), _
                                                         SSL.Location.X.ToString("F2"), _
                                                         "", _
                                                         "", _
                                                         (Sln.ToString("00.00") & "%"), _
                                                         SSL.StyleName)
                                        ElseIf SSL.SlopeLabelType = Autodesk.Civil.DatabaseServices.SurfaceSlopeLabelType.TwoPoints Then
                                            ' Both points of a two-point label are converted to
                                            ' Point3d before their Y and X are formatted to two
                                            ' decimals.
                                            Dim SIN3 As AutoCAD.Geometry.Point3d = SupExtPoint2d.To3D(SSL.Location)
                                            Dim SOT3 As AutoCAD.Geometry.Point3d = SupExtPoint2d.To3D(SSL.Location2)
                                            DGV.Rows.Add(SIN3.Y.ToString("F2"), _
                                                         SIN3.X.ToString("F2"), _
                                                         SOT3.Y.ToString("F2"), _
                                                         SOT3.X.ToString("F2"), _
                                                         (Sln.ToString("00.00") & "%"), _
                                                         SSL.StyleName)
                                            Doubles = True
                                        End If
                                    Else
                                        ' Labels of other surfaces get no row. The message is kept
                                        ' and echoed once, after the transaction.
                                        Msg = "DS> One or more labels did not belong to the selected surface."
                                    End If
                                Next
                                '--------------------
                                'Table Column Filter
                                '--------------------
                                If Doubles = False Then
                                    'If ... could be adjusted in the data loop above for singles and doubles separately?
                                    DGV.Columns.Remove("COL003")
                                    DGV.Columns.Remove("COL004")
                                End If
                                SupExtDataGrid.PromptOutput(DGV)
                            End Using
                        ' OFFSET places pairs of single-point labels to the left and right of an
                        ' alignment or curve at a fixed station interval.
                        Case "OFFSET"
                            'Slope Labels at a defined offset at a defined spacing
                            Dim PE2 As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbLf & "DS> Select Linear Object:")
                            PE2.SetRejectMessage(vbLf & "DS> Selection Error !")
                            PE2.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.Alignment), False)
                            ' False allows derived classes, so besides alignments any Curve
                            ' subtype, such as a line, arc or polyline, is accepted.
                            PE2.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Curve), False)
                            Dim PE2R As Autodesk.AutoCAD.EditorInput.PromptEntityResult = SupExtEditor.ActEdt.GetEntity(PE2)
                            If PE2R.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Select
                            Dim Sta1 As Double, Sta2 As Double
                            Dim CReq As Autodesk.AutoCAD.DatabaseServices.Curve = Nothing
                            Dim LinId As Autodesk.AutoCAD.DatabaseServices.ObjectId = PE2R.ObjectId
                            Dim SDE As Autodesk.AutoCAD.DatabaseServices.Entity = LinId.GetObject(AutoCAD.DatabaseServices.OpenMode.ForRead)
                            ' For an alignment, stations run from its starting to its ending
                            ' station and points are measured along its BaseCurve. For a plain
                            ' curve, Sta1 stays at its default of 0 and Sta2 is the curve's
                            ' length.
                            If TypeOf SDE Is Autodesk.Civil.DatabaseServices.Alignment Then
                                Dim CIV As Autodesk.Civil.DatabaseServices.Alignment = SDE
                                Sta1 = CIV.StartingStation
                                Sta2 = CIV.EndingStation
                                CReq = CIV.BaseCurve
                            Else
                                CReq = SDE
                                Sta2 = CReq.GetDistanceAtParameter(CReq.EndParam)
                            End If
                            Dim Sta As New Autodesk.AutoCAD.EditorInput.PromptDoubleOptions(vbCrLf & "DS> Begin Station:")
                            Sta.DefaultValue = Sta1
                            Dim Sop As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(Sta)
                            If Sop.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Select
                            Dim Fin As New Autodesk.AutoCAD.EditorInput.PromptDoubleOptions(vbCrLf & "DS> Ending Station:")
                            Fin.DefaultValue = Sta2
                            Dim Fop As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(Fin)
                            If Fop.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Select
                            Dim DisInt As New Autodesk.AutoCAD.EditorInput.PromptDistanceOptions(vbCrLf & "DS> Distance Interval:")
                            ' The interval and offsets default to their last saved values, falling
                            ' back to 100.0 and 50.0 on first use. Zero is refused for the
                            ' interval because it becomes the loop step.
                            DisInt.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "SurSlpLab", "DisInt", 100.0)
                            DisInt.AllowZero = False
                            Dim Int As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(DisInt)
                            If Int.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Select
                            Dim LftOfs As New Autodesk.AutoCAD.EditorInput.PromptDistanceOptions(vbCrLf & "DS> Left Offset:")
                            LftOfs.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "SurSlpLab", "LftOfs", 50.0)
                            Dim Lef As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(LftOfs)
                            If Lef.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Select
                            Dim RgtOfs As New Autodesk.AutoCAD.EditorInput.PromptDistanceOptions(vbCrLf & "DS> Right Offset:")
                            RgtOfs.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "SurSlpLab", "RgtOfs", 50.0)
                            Dim Rgt As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(RgtOfs)
                            If Rgt.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Select
                            Dim P3Nxt As AutoCAD.Geometry.Point3d = AutoCAD.Geometry.Point3d.Origin
                            'OBJECTIVE: Locate at the required stations and give the left and right offsets, then
                            '           populate the slope labels as asked.
                            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "SurSlpLab", "LftOfs", Lef.Value)
                            ' The three values are saved only once every prompt has succeeded.
                            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "SurSlpLab", "RgtOfs", Rgt.Value)
                            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "SurSlpLab", "DisInt", Int.Value)
                            ' Stations become distances along the curve by subtracting the
                            ' starting station. For an alignment starting at 1000, a begin of 1000
                            ' and an end of 1300 give distances 0 to 300.
                            Dim BegSta As Double = Sop.Value - Sta1
                            Dim EndSta As Double = Fop.Value - Sta1
                            ' With a Double step the loop runs while Dis1 does not exceed EndSta.
                            ' Step 100 over 0 to 300 visits 0, 100, 200 and 300; an end below the
                            ' begin gives no pass at all.
                            For Dis1 As Double = BegSta To EndSta Step Int.Value
                                Dim Whd As Double = Double.NaN
                                Dim Loc As AutoCAD.Geometry.Point3d = CReq.GetPointAtDist(Dis1)
                                ' The heading is taken towards a point 0.01 further along. At the
                                ' last distance, where nothing may lie ahead, it looks 0.01 back
                                ' instead and adds 180, so the heading still points forward.
                                If Dis1 < EndSta Then
                                    P3Nxt = CReq.GetPointAtDist(Dis1 + 0.01)
                                    Whd = SupExtMath.Azimuth(Loc, P3Nxt)
                                Else
                                    P3Nxt = CReq.GetPointAtDist(Dis1 - 0.01)
                                    Whd = SupExtMath.Azimuth(Loc, P3Nxt) + 180.0
                                End If
                                '-------------------------------
                                'Left Offset and Right Offset...
                                '-------------------------------
                                Dim LftPnt As AutoCAD.Geometry.Point3d = SupExtMath.PntPolar(Loc, Whd + 90.0, Lef.Value, Double.MinValue)
                                Autodesk.Civil.DatabaseServices.SurfaceSlopeLabel.Create(OID, SupExtPoint3d.To2D(LftPnt))
                                Dim RgtPnt As AutoCAD.Geometry.Point3d = SupExtMath.PntPolar(Loc, Whd + 270.0, Rgt.Value, Double.MinValue)
                                Autodesk.Civil.DatabaseServices.SurfaceSlopeLabel.Create(OID, SupExtPoint3d.To2D(RgtPnt))
                            Next
                        ' REPORT lists the selected labels of the chosen surface with their
                        ' coordinates and the label's displayed text, taken from
                        ' CivCommon.AeccLabelText.
                        Case "REPORT"
                            Dim smFlt(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
                            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Slope Labels ...")
                            smFlt.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.Start, "AECC_SURFACE_SLOPE_LABEL"), 0)
                            Dim MF As New Autodesk.AutoCAD.EditorInput.SelectionFilter(smFlt)
                            Dim ALL As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(MF)
                            If ALL.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Select
                            Using DGV As New Windows.Forms.DataGridView
                                DGV.AllowUserToAddRows = False
                                DGV.RowHeadersVisible = False
                                DGV.Columns.Add("COL001", "NumPts")
                                DGV.Columns.Add("COL002", "PriNor")
                                DGV.Columns.Add("COL003", "PriEas")
                                DGV.Columns.Add("COL004", "SecNor")
                                DGV.Columns.Add("COL005", "SecEas")
                                DGV.Columns.Add("COL006", "SlpVal")
                                DGV.Tag = SDF.Name & " Slope Labels"
                                For Each ObjID As AutoCAD.DatabaseServices.ObjectId In ALL.Value.GetObjectIds
                                    Dim SSL As Autodesk.Civil.DatabaseServices.SurfaceSlopeLabel = ObjID.GetObject(AutoCAD.DatabaseServices.OpenMode.ForRead)
                                    If SSL.FeatureId = OID Then
                                        Dim TXT As String = CivCommon.AeccLabelText(SSL)
                                        If SSL.SlopeLabelType = Autodesk.Civil.DatabaseServices.SurfaceSlopeLabelType.OnePoint Then
                                            ' Coordinates use format 0.00, and a one-point row
                                            ' leaves the secondary cells empty.
                                            DGV.Rows.Add("1", _
                                                         SSL.Location.Y.ToString("0.00"), _
                                                         SSL.Location.X.ToString("0.00"), _
                                                         "", _
                                                         "", _
                                                         TXT)
                                        ElseIf SSL.SlopeLabelType = Autodesk.Civil.DatabaseServices.SurfaceSlopeLabelType.TwoPoints Then
                                            DGV.Rows.Add("2", _
                                                         SSL.Location.Y.ToString("0.00"), _
                                                         SSL.Location.X.ToString("0.00"), _
                                                         SSL.Location2.Y.ToString("0.00"), _
                                                         SSL.Location2.X.ToString("0.00"), _
                                                         TXT)
                                        End If
                                    Else
                                        Msg = "DS> One or more labels did not belong to the selected surface."
                                    End If
                                Next
                                SupExtDataGrid.PromptOutput(DGV)
                            End Using
                        ' STYLES gives each selected label of the surface a slope label style
                        ' whose name states a numeric range containing the label's slope.
                        Case "STYLES"
                            Dim smFlt(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
                            smFlt.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.Start, "AECC_SURFACE_SLOPE_LABEL"), 0)
                            Dim MF As New Autodesk.AutoCAD.EditorInput.SelectionFilter(smFlt)
                            Dim ALL As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(MF)
                            If ALL.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Select
                            Dim CivilDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
                            Dim LblStyles As Autodesk.Civil.DatabaseServices.Styles.LabelStyleCollection = CivilDoc.Styles.LabelStyles.SurfaceLabelStyles.SlopeLabelStyles
                            Dim SlpStyles As New Dictionary(Of AutoCAD.DatabaseServices.ObjectId, Tuple(Of Double, Double))
                            For Each ObjID As AutoCAD.DatabaseServices.ObjectId In LblStyles
                                Dim LblStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle = ObjID.GetObject(AutoCAD.DatabaseServices.OpenMode.ForRead)
                                ' Names are lower-cased so " to " matches in any case; for
                                ' example, a style called 2 To 5 Percent becomes 2 to 5 percent.
                                Dim LblName As String = LblStyle.Name.ToLower
                                If LblName.Contains(" to ") Then
                                    LblName = GenStrings.StripDouble(LblName)
                                    Dim SplName As New List(Of String)(LblName.Split(" "c))
                                    ' Only the first "to" token is used, and it needs a token on
                                    ' each side. So "2 to 5 percent" yields the range 2 to 5,
                                    ' while a name starting with "to" is skipped.
                                    Dim ToIndex As Integer = SplName.IndexOf("to")
                                    If ToIndex > 0 And ToIndex < SplName.Count - 1 Then
                                        If IsNumeric(SplName.Item(ToIndex - 1)) And IsNumeric(SplName.Item(ToIndex + 1)) Then
                                            Dim PriVal As Double = GenStrings.ToDouble(SplName.Item(ToIndex - 1))
                                            Dim SecVal As Double = GenStrings.ToDouble(SplName.Item(ToIndex + 1))
                                            ' Each style that qualifies is stored with its low and
                                            ' high pair. Styles where a neighbour of "to" is not
                                            ' numeric are left out.
                                            SlpStyles.Add(ObjID, Tuple.Create(Of Double, Double)(PriVal, SecVal))
                                        End If
                                    End If
                                End If
                            Next
                            ' If no style has a range name, no label is changed and a notice is
                            ' echoed instead.
                            If SlpStyles.Count > 0 Then
                                For Each ObjID As AutoCAD.DatabaseServices.ObjectId In ALL.Value.GetObjectIds
                                    Dim SSL As Autodesk.Civil.DatabaseServices.SurfaceSlopeLabel = ObjID.GetObject(AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                    If SSL.FeatureId = OID Then
                                        ' The label's slope comes from Surfaces.SlopeOf and is
                                        ' made positive, so the ranges are compared as positive
                                        ' numbers.
                                        Dim SSV As Double = Math.Abs(Surfaces.SlopeOf(SDF, SSL, 2))
                                        For Each SL As KeyValuePair(Of AutoCAD.DatabaseServices.ObjectId, Tuple(Of Double, Double)) In SlpStyles
                                            ' Ranges are inclusive at both ends, and the first
                                            ' style in the loop whose range contains the slope
                                            ' wins. With styles 0 to 2 and 2 to 5, a slope of
                                            ' exactly 2 fits both and gets whichever is reached
                                            ' first. A slope outside every range keeps its style.
                                            If SSV >= SL.Value.Item1 And SSV <= SL.Value.Item2 Then
                                                SSL.StyleId = SL.Key
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        Msg = "DS> One or more labels did not belong to the selected surface."
                                    End If
                                Next
                            Else
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Range Valued Defined !!!", True)
                            End If
                    End Select
                End If
                ' Commit runs on every path that reaches here, including cancelled prompts, so
                ' labels created before an early Exit Select are kept.
                TR.Commit()
            End Using
        End With
        ' The message is set only when EXPORT, LIST, REPORT or STYLES met a label from another
        ' surface. It always holds the same text, so it is echoed once however many such labels
        ' there were.
        If Msg.Length > 0 Then SupExtEditor.EchoString(SupExtEditor.ActEdt, Msg, True)
    End Sub
#End Region
End Module
