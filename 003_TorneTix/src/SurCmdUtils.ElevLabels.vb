' Implements an interactive Civil 3D command that creates, copies, converts, imports, exports,
' rotates and summarizes surface elevation labels for one picked TIN or grid surface. ElevLabels
' prompts for the surface, outlines its extents, asks for a main option, and then runs a separate
' workflow for each keyword, each with its own follow-up prompts. All of this work happens inside
' a single transaction on the active drawing's database. Labels made through
' SurfaceElevationLabel.Create and objects opened through ObjectId.GetObject depend on that
' transaction being the top one, and no change is kept until the commit at the end. Prompt
' defaults are read from registry values keyed by the command name and written back after each
' successful answer, so every answer becomes the next run's default.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Imports System.IO
Imports System.Drawing
Imports System.Text

Partial Public Module SurCmdUtils

    '===================================================================================================
    Public Sub ElevLabels()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Serves as the registry subkey under "C3DTools" for every remembered default in this
        ' command (PriOpt, AddOpt, StaInt, OfsLst, AddInc, DupFrz, MthOpt, StaTpl), so renaming it
        ' drops all saved answers.
        Dim sCmdName As String = "SurElvLab"

        Dim eoSden As New PromptEntityOptions(vbLf & "DS> Select Surface: ")
        eoSden.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Both classes are added with exact matching, so only TinSurface and GridSurface entities
        ' pass the pick; other surface classes, including ones derived from these two, get the
        ' reject message.
        eoSden.AddAllowedClass(GetType(TinSurface), True)        'Civil3D 2018 Update 1.
        eoSden.AddAllowedClass(GetType(GridSurface), True)       'Civil3D 2018 Update 1.

        ' Cancelling the surface pick skips the whole command, including the transaction and the
        ' outline cleanup at the end.
        Dim perSder As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(eoSden)

        If perSder.Status = PromptStatus.OK Then

            ' Collects a warning set by the Export and Stats branches when some selected labels
            ' belong to another surface; it is echoed only after the transaction ends.
            Dim strMsg As String = ""

            'Filter for all valid spot elevation labels.
            Dim tvsFilter(0) As TypedValue

            ' Every branch below creates labels on, or compares each label's FeatureId against,
            ' this one surface id.
            Dim oidSurface As ObjectId = perSder.ObjectId
            Dim dbsDocument As Database = Application.DocumentManager.MdiActiveDocument.Database
            ' One transaction covers every option; SurfaceElevationLabel.Create and the
            ' ObjectId.GetObject calls below work through it as the top transaction, and all
            ' changes stay pending until tas.Commit at the end.
            Using tas As Transaction = dbsDocument.TransactionManager.StartTransaction

                Dim srfSuraces As Autodesk.Civil.DatabaseServices.Surface = tas.GetObject(oidSurface, OpenMode.ForRead)
                Dim extBounds As Extents3d = srfSuraces.GeometricExtents

                ' Outlines the picked surface's geometric extents while the option prompts run, so
                ' the user can see which surface is active; DrawClear removes the outline after
                ' the transaction.
                SupExtEditor.DrawRectangle(SupExtEditor.ActEdt, extBounds.MinPoint, extBounds.MaxPoint, 4)

                Dim kwsElvLab As New PromptKeywordOptions("" & vbCrLf & "DS> Option ")
                kwsElvLab.Keywords.Add("Add")           'Add label(s) to surface.
                kwsElvLab.Keywords.Add("Bounds")
                kwsElvLab.Keywords.Add("Convert")       'Add an elevation label for nodal objects.
                kwsElvLab.Keywords.Add("Duplicate")     'Copy selected elevation labels.
                kwsElvLab.Keywords.Add("Export")        'Export elevation labels to a file.
                kwsElvLab.Keywords.Add("High")          'Add elevation labels for surface maximum vertices.
                kwsElvLab.Keywords.Add("Import")        'Add elevation labels from a text files.
                kwsElvLab.Keywords.Add("Low")           'Add elevation labels for surface minimum vertices.
                kwsElvLab.Keywords.Add("Rotate")        'Rotate elevation labels using centerlines or lines.
                kwsElvLab.Keywords.Add("Stats")         'Report elevation label statistics.
                ' The last chosen main option becomes the default, falling back to Add on first
                ' use.
                kwsElvLab.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools",
                                                                                   sCmdName, "PriOpt", "Add")
                Dim resKeywords As PromptResult = SupExtEditor.ActEdt.GetKeywords(kwsElvLab)

                If resKeywords.Status = PromptStatus.OK Then

                    ' The choice is saved straight after a successful prompt and before its branch
                    ' runs, so it is remembered even if a later prompt is cancelled.
                    DotNetSupp.GenRegistry.RegPutValue("C3DTools",
                                                          sCmdName, "PriOpt", resKeywords.StringResult)

                    ' Each keyword selects an independent workflow with its own prompts;
                    ' cancelling any of them drops out of the Select to the commit, which keeps
                    ' whatever that branch had already created.
                    Select Case resKeywords.StringResult
                        Case "Add"
                            Dim kwsAddLab As New PromptKeywordOptions(vbLf & "DS> Option:")
                            kwsAddLab.Keywords.Add("Alignment")      'Place elevation labels at alignment intervals.
                            kwsAddLab.Keywords.Add("Objects")        'Place elevation labels at selected objects.
                            kwsAddLab.AllowNone = True
                            kwsAddLab.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools",
                                                                                               sCmdName, "AddOpt", "Objects")
                            Dim resAddLab As PromptResult = SupExtEditor.ActEdt.GetKeywords(kwsAddLab)
                            If resAddLab.Status = PromptStatus.OK Then

                                DotNetSupp.GenRegistry.RegPutValue("C3DTools",
                                                                       sCmdName, "AddOpt", resAddLab.StringResult)

                                Select Case resAddLab.StringResult
                                    Case "Alignment"

                                        Dim ainAlignInfo As Alignments.AlignInfo = Alignments.SelectAlignment
                                        ' Only a valid horizontal alignment id lets the station
                                        ' and offset prompts run.
                                        If ainAlignInfo.HorOid.IsValid Then

                                            Dim dosSBeg As New PromptDoubleOptions(vbCrLf & "DS> Begin Station:")
                                            ' The station range defaults to the alignment's own
                                            ' begin and end stations, so pressing Enter twice
                                            ' labels the full length.
                                            dosSBeg.DefaultValue = ainAlignInfo.BegSta
                                            Dim dreSBeg As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(dosSBeg)
                                            If dreSBeg.Status = PromptStatus.OK Then

                                                Dim dosSend As New PromptDoubleOptions(vbCrLf & "DS> Ending Station:")
                                                dosSend.DefaultValue = ainAlignInfo.EndSta
                                                Dim dreSend As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(dosSend)
                                                If dreSend.Status = PromptStatus.OK Then

                                                    Dim dosSint As New PromptDoubleOptions(vbCrLf & "DS> Station Interval:")
                                                    dosSint.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools",
                                                                                                                 sCmdName, "StaInt", 25.0)
                                                    ' A zero interval is refused because the station
                                                    ' loop below steps by this value and would never
                                                    ' advance.
                                                    dosSint.AllowZero = False
                                                    Dim dreSint As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(dosSint)
                                                    If dreSint.Status = PromptStatus.OK Then

                                                        Dim psoOffsts As New PromptStringOptions(vbCrLf & "DS> Offsets (Comma Separated):")
                                                        ' Offsets are entered as one comma-separated string;
                                                        ' the default -10.0,0.0,10.0 gives three labels per
                                                        ' station: 10 units left, on the centerline and 10
                                                        ' units right, with negative meaning left as in the
                                                        ' PointLocation calls below.
                                                        psoOffsts.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools",
                                                                                                                       sCmdName, "OfsLst", "-10.0,0.0,10.0")
                                                        Dim psrOffsts As PromptResult = SupExtEditor.ActEdt.GetString(psoOffsts)
                                                        If psrOffsts.Status = PromptStatus.OK Then

                                                            Dim lstNodes As New List(Of Point3d)

                                                            ' Interval and offsets are saved only after all four
                                                            ' prompts succeed, so a cancel partway through keeps
                                                            ' the previous defaults.
                                                            DotNetSupp.GenRegistry.RegPutValue("C3DTools",
                                                                                                   sCmdName, "StaInt", dreSint.Value)
                                                            DotNetSupp.GenRegistry.RegPutValue("C3DTools",
                                                                                                   sCmdName, "OfsLst", psrOffsts.StringResult)
                                                            Dim lstOffsts As List(Of String) = New List(Of String)(psrOffsts.StringResult.Split(","c))

                                                            ' Stations run from the begin station to the end
                                                            ' station in interval steps, with both ends
                                                            ' included. Begin 0, end 100 and interval 25 visit
                                                            ' 0, 25, 50, 75 and 100, and three offsets give up
                                                            ' to 15 labels. With a positive interval and a begin
                                                            ' station past the end station, the loop body never
                                                            ' runs.
                                                            For dblCurSta As Double = dreSBeg.Value To dreSend.Value Step dreSint.Value

                                                                ' The angle stays 0 unless both side points below
                                                                ' are found, so at a station where PointLocation
                                                                ' fails the labels are left unrotated.
                                                                Dim dblAngle As Double = 0

                                                                Dim dblLftNor As Double
                                                                Dim dblLftEst As Double
                                                                Dim dblRgtNor As Double
                                                                Dim dblRgtEst As Double
                                                                '"-1.0" = Left
                                                                If Alignments.PointLocation(ainAlignInfo.HorOid, dblCurSta, -1.0, dblLftNor, dblLftEst) Then
                                                                    '"+1.0" = Right
                                                                    If Alignments.PointLocation(ainAlignInfo.HorOid, dblCurSta, 1.0, dblRgtNor, dblRgtEst) Then
                                                                        ' Two points one unit either side of the centerline
                                                                        ' at the same station span a line across the
                                                                        ' alignment; AngleMath turns the left-to-right
                                                                        ' direction into the angle given to every label at
                                                                        ' this station.
                                                                        dblAngle = SupExtMath.AngleMath(dblLftEst, dblLftNor, dblRgtEst, dblRgtNor)
                                                                    End If
                                                                End If

                                                                Dim dblOfsNor As Double
                                                                Dim dblOfsEst As Double
                                                                For Each strOffst As String In lstOffsts

                                                                    ' An offset that PointLocation cannot place gets no
                                                                    ' label, and the loop moves on to the next offset.
                                                                    If Alignments.PointLocation(ainAlignInfo.HorOid, dblCurSta, DotNetSupp.GenStrings.ToDouble(strOffst), dblOfsNor,
                                                                                                dblOfsEst) Then

                                                                        ' Point2d takes X then Y, so the easting goes first
                                                                        ' and the northing second.
                                                                        Dim dblAlignNE As New Point2d(dblOfsEst, dblOfsNor)
                                                                        Dim oidSpotLabel As ObjectId = SurfaceElevationLabel.Create(oidSurface, dblAlignNE)
                                                                        Dim sedElevLable As SurfaceElevationLabel = oidSpotLabel.GetObject(OpenMode.ForWrite)
                                                                        ' The new label is opened for write through the open
                                                                        ' transaction, so its rotation is set before the
                                                                        ' commit.
                                                                        sedElevLable.RotationAngle = dblAngle

                                                                    End If

                                                                Next strOffst

                                                            Next dblCurSta

                                                        End If
                                                    End If
                                                End If
                                            End If

                                        End If

                                    Case "Objects"

                                        'Select nodal objects.
                                        Dim slsNoders As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection
                                        ' The selection accepts any object type;
                                        ' SupExtEntity.Points decides which points each object
                                        ' contributes.
                                        If slsNoders.Status = PromptStatus.OK Then
                                            Dim dosAddInc As New PromptDistanceOptions(vbCrLf & "DS> Increment Distance (0.0 for Vertices)")
                                            ' Zero is allowed and, per the prompt text, means
                                            ' vertices only; negative distances are refused.
                                            ' Pressing Enter uses the saved AddInc value.
                                            dosAddInc.AllowZero = True
                                            dosAddInc.AllowNegative = False
                                            dosAddInc.AllowNone = True
                                            dosAddInc.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools",
                                                                                                           sCmdName, "AddInc", 0.0)
                                            Dim dreNodes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(dosAddInc)
                                            If dreNodes.Status = PromptStatus.OK Then
                                                Dim lstNodes As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                                                Dim intInc As Double = dreNodes.Value

                                                ' The increment is saved before any object is
                                                ' processed and is passed unchanged to
                                                ' SupExtEntity.Points for every selected object.
                                                DotNetSupp.GenRegistry.RegPutValue("C3DTools", sCmdName,
                                                                                      "AddInc", intInc)

                                                Dim idsEmts As New ObjectIdCollection(slsNoders.Value.GetObjectIds)
                                                ' Points from all selected objects are gathered into
                                                ' one list first, so PurgeDups works on the combined
                                                ' points rather than one object at a time.
                                                For Each oidEmt As ObjectId In idsEmts

                                                    Dim entEmt As Autodesk.AutoCAD.DatabaseServices.Entity = oidEmt.GetObject(OpenMode.ForRead)

                                                    Dim lstVrts As List(Of Autodesk.AutoCAD.Geometry.Point3d) = SupExtEntity.Points(entEmt, intInc)

                                                    lstNodes.AddRange(lstVrts.ToArray)

                                                Next oidEmt

                                                SupExtPoint3d.PurgeDups(lstNodes, False)

                                                For Each ptiVrt3d As Autodesk.AutoCAD.Geometry.Point3d In lstNodes
                                                    ' Only the XY of each point is used; the label
                                                    ' reports the surface elevation at that location,
                                                    ' not the object's Z.
                                                    SurfaceElevationLabel.Create(oidSurface, SupExtPoint3d.To2D(ptiVrt3d))
                                                Next ptiVrt3d

                                            End If
                                        End If

                                End Select

                            End If

                        Case "Convert"

                            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Nodal Objects ...")

                            ' The DXF start filter lists several entity names in one
                            ' comma-separated value, so the selection accepts COGO points, block
                            ' inserts, MText, points and single-line text and drops everything
                            ' else.
                            tvsFilter.SetValue(New TypedValue(DxfCode.Start, "AECC_COGO_POINT,INSERT,MTEXT,POINT,TEXT"), 0)

                            Dim sfdCNoder As New SelectionFilter(tvsFilter)
                            Dim slsCNoder As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(sfdCNoder)
                            If slsCNoder.Status = PromptStatus.OK Then

                                Dim idsSelect As New ObjectIdCollection(slsCNoder.Value.GetObjectIds)                     'Set group members.

                                ' DELOBJ is the AutoCAD setting for deleting source objects; any
                                ' nonzero value makes each object that produced a label get erased
                                ' after its label is made.
                                Dim blnDelete As Boolean = IIf(Application.GetSystemVariable("DELOBJ") = 0, False, True)
                                For Each oidPoint As ObjectId In idsSelect

                                    Dim PointLoc As Point2d = Point2d.Origin
                                    ' Opened for write up front because Erase below needs write
                                    ' access.
                                    Dim entPoint As Autodesk.AutoCAD.DatabaseServices.Entity = tas.GetObject(oidPoint, OpenMode.ForWrite)

                                    'X Y.
                                    If TypeOf (entPoint) Is BlockReference Then
                                        Dim biGrade As BlockReference = entPoint
                                        PointLoc = SupExtPoint3d.To2D(biGrade.Position)

                                    ElseIf TypeOf (entPoint) Is MText Then
                                        Dim mtxElev As MText = entPoint
                                        PointLoc = SupExtPoint3d.To2D(mtxElev.Location)

                                    ElseIf TypeOf (entPoint) Is DBPoint Then           'Non-updateable.
                                        Dim dbpElev As DBPoint = entPoint
                                        PointLoc = SupExtPoint3d.To2D(dbpElev.Position)

                                    ElseIf TypeOf (entPoint) Is DBText Then
                                        Dim dbtElev As DBText = entPoint
                                        PointLoc = SupExtPoint3d.To2D(dbtElev.Position)

                                    ElseIf TypeOf (entPoint) Is CogoPoint Then
                                        Dim cgoPoint As CogoPoint = tas.GetObject(oidPoint, OpenMode.ForWrite)
                                        ' A COGO point supplies its easting and northing directly,
                                        ' used as X and Y.
                                        PointLoc = New Point2d(cgoPoint.Easting, cgoPoint.Northing)

                                    End If

                                    ' Point2d.Origin serves as the "no location" marker. An object
                                    ' of an unlisted type gets no label and is not erased, and
                                    ' neither does one lying exactly at 0,0.
                                    If PointLoc <> Point2d.Origin Then

                                        Dim oidSpotLabel As ObjectId = SurfaceElevationLabel.Create(oidSurface, PointLoc)

                                        If blnDelete = True Then
                                            entPoint.Erase()
                                        End If

                                    End If

                                Next oidPoint

                            End If

                        Case "Duplicate"

                            Dim tvsElevLable(0) As TypedValue
                            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Spot Elevations ...")
                            ' This DXF-name filter, also used by Export, Rotate and Stats, lets
                            ' only surface elevation labels be picked.
                            tvsElevLable.SetValue(New TypedValue(DxfCode.Start, "AECC_SURFACE_ELEVATION_LABEL"), 0)
                            Dim sedElevLable As New SelectionFilter(tvsElevLable)
                            Dim sesDupLables As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(sedElevLable)

                            If sesDupLables.Status = PromptStatus.OK Then

                                Dim kwsFrzOrg As New PromptKeywordOptions(vbLf & "DS> Freeze Original Layers:")
                                kwsFrzOrg.Keywords.Add("Yes")
                                kwsFrzOrg.Keywords.Add("No")
                                kwsFrzOrg.AllowNone = True
                                ' The default answer Yes freezes the source layers after copying,
                                ' leaving the copies on the current layer visible.
                                kwsFrzOrg.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools",
                                                                                                   sCmdName, "DupFrz", "Yes")
                                Dim ksrFrzOrg As PromptResult = SupExtEditor.ActEdt.GetKeywords(kwsFrzOrg)

                                If ksrFrzOrg.Status = PromptStatus.OK Then

                                    Dim oidLayers As New List(Of ObjectId)

                                    DotNetSupp.GenRegistry.RegPutValue("C3DTools", sCmdName,
                                                                           "DupFrz", ksrFrzOrg.StringResult)

                                    ' Each selected label not already on the picked surface gets a
                                    ' copy on that surface at the same anchor point. The copy
                                    ' takes the source's style, anchor marker, leader settings,
                                    ' mask, rotation, label position and pin state. Labels already
                                    ' on the picked surface are not copied.
                                    For Each oidSedLable As ObjectId In sesDupLables.Value.GetObjectIds

                                        Dim sedClone01 As SurfaceElevationLabel = oidSedLable.GetObject(OpenMode.ForRead)
                                        Dim oidElevLable As ObjectId = sedClone01.FeatureId
                                        If oidElevLable.Equals(oidSurface) = False Then
                                            Dim oidElCpy01 As ObjectId = SurfaceElevationLabel.Create(oidSurface, sedClone01.Location)
                                            Dim sedCopy01 As SurfaceElevationLabel = oidElCpy01.GetObject(OpenMode.ForWrite)
                                            sedCopy01.StyleId = sedClone01.StyleId
                                            sedCopy01.AnchorMarkerStyleId = sedClone01.AnchorMarkerStyleId
                                            sedCopy01.AnchorMarkerRotationAngle = sedClone01.AnchorMarkerRotationAngle
                                            sedCopy01.LeaderAttachment = sedClone01.LeaderAttachment
                                            sedCopy01.LeaderTailVisibility = sedClone01.LeaderTailVisibility
                                            sedCopy01.LeaderVisibility = sedClone01.LeaderVisibility
                                            sedCopy01.Mask = sedClone01.Mask
                                            sedCopy01.RotationAngle = sedClone01.RotationAngle
                                            sedCopy01.LabelLocation = sedClone01.LabelLocation
                                            sedCopy01.Pinned = sedClone01.Pinned
                                            ' Copies go to the current layer, which the freeze
                                            ' step below skips, so they stay visible when the
                                            ' source layers are frozen.
                                            sedCopy01.LayerId = SupExtDatabase.ActDbs.Clayer        'Place on current layer.
                                        End If

                                        'Store original labels layer.
                                        SupExtObjectId.CheckAdd(oidLayers, sedClone01.LayerId)

                                    Next oidSedLable

                                    'Freeze layers.
                                    If ksrFrzOrg.StringResult = "Yes" Then

                                        ' The layers gathered from every selected label, whether
                                        ' copied or not, are the ones frozen here.
                                        Dim oidLayerTable As ObjectId = dbsDocument.LayerTableId
                                        Dim ltbLayerTable As LayerTable = oidLayerTable.GetObject(OpenMode.ForRead)
                                        For Each oidLayer As ObjectId In oidLayers
                                            ' The current layer is skipped because AutoCAD does
                                            ' not allow freezing it.
                                            If oidLayer.Equals(dbsDocument.Clayer) Then Continue For
                                            Dim ltrLayerTrec As LayerTableRecord = oidLayer.GetObject(OpenMode.ForWrite)
                                            ltrLayerTrec.IsFrozen = True
                                        Next oidLayer

                                    End If

                                End If

                            End If

                        Case "Export"

                            Dim tvsElevLable(0) As TypedValue
                            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Spot Elevations ...")
                            tvsElevLable.SetValue(New TypedValue(DxfCode.Start, "AECC_SURFACE_ELEVATION_LABEL"), 0)
                            Dim sedElevLable As New SelectionFilter(tvsElevLable)
                            Dim sesElevLables As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(sedElevLable)

                            If sesElevLables.Status = PromptStatus.OK Then

                                Dim idsElevLables As New ObjectIdCollection(sesElevLables.Value.GetObjectIds)

                                ' The output format follows the chosen file's extension rather
                                ' than the filter index; the default name is the drawing's full
                                ' path with its extension changed to .csv.
                                Using sfd As New System.Windows.Forms.SaveFileDialog
                                    sfd.Filter = "All Supported Formats|*.auf;*.csv|Autodesk Uploadable File (*.auf)|*.auf|Comma Separated Values File (*.csv)|*.csv"
                                    sfd.Title = "Specify Output File"
                                    sfd.DefaultExt = "csv"
                                    sfd.FileName = System.IO.Path.ChangeExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt), ".csv")
                                    If sfd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                                        Dim strFilePath As String = sfd.FileName
                                        ' Example: "spots.auf" gives "AUF". Only AUF and CSV write
                                        ' lines, so any other extension leaves an empty file.
                                        Dim strNtnType As String = System.IO.Path.GetExtension(strFilePath).Replace(".", "").ToUpper
                                        ' The file is overwritten, not appended to, because the
                                        ' append flag is False.
                                        Using stwNetwork As New StreamWriter(strFilePath, False, Encoding.Default)

                                            For Each oidElevLabel As ObjectId In idsElevLables

                                                Dim sedSurLabel As SurfaceElevationLabel = tas.GetObject(oidElevLabel, OpenMode.ForRead)
                                                Dim oidElevLabelBase As ObjectId = sedSurLabel.FeatureId
                                                ' Labels on another surface are left out of the file
                                                ' and only set the warning echoed after the
                                                ' transaction.
                                                If oidElevLabelBase = oidSurface Then
                                                    Dim pt3dLable As Point2d = sedSurLabel.Location
                                                    ' The written elevation is sampled from the surface
                                                    ' at the label's XY, not read from the label text.
                                                    Dim dblElev As Double = srfSuraces.FindElevationAtXY(pt3dLable.X, pt3dLable.Y)
                                                    If strNtnType = "AUF" Then
                                                        ' The label's handle value serves as the point
                                                        ' number, giving a unique integer per label within
                                                        ' the drawing.
                                                        Dim lngPoint As Int64 = oidElevLabel.Handle.Value
                                                        ' Commas are removed from the surface name and
                                                        ' description so the free-text last field cannot add
                                                        ' extra comma-separated columns.
                                                        Dim sDescript As String = srfSuraces.Name.Replace(",", "") & " - " & srfSuraces.Description.Replace(",", "")
                                                        ' AUF order is number, northing (Y), easting (X),
                                                        ' elevation, description, and InvariantCulture keeps
                                                        ' a period as the decimal separator whatever the
                                                        ' system locale. Example: handle value 675 at X
                                                        ' 2000, Y 5000 and elevation 101.25 writes
                                                        ' 675,5000,2000,101.25 followed by the name and
                                                        ' description.
                                                        stwNetwork.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2},{3},{4}", lngPoint, pt3dLable.Y, pt3dLable.X, dblElev, sDescript))
                                                    ElseIf strNtnType = "CSV" Then
                                                        ' CSV order is X, Y, elevation, with no header row.
                                                        stwNetwork.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}", pt3dLable.X, pt3dLable.Y, dblElev))
                                                    End If

                                                Else
                                                    strMsg = "DS> One or more labels did not belong to the selected surface."
                                                End If

                                            Next oidElevLabel

                                            stwNetwork.Close()

                                        End Using

                                    End If
                                End Using

                            End If

                        Case "High", "Low"

                            Dim lstElevPts As New List(Of Point3d)

                            Dim gspSurface As GeneralSurfaceProperties = srfSuraces.GetGeneralProperties
                            ' For Low this variable holds the minimum elevation instead; IIf
                            ' evaluates both properties and returns the one chosen by the keyword.
                            Dim dblMaxEle As Double = IIf(resKeywords.StringResult = "High", gspSurface.MaximumElevation, gspSurface.MinimumElevation)

                            'Only points with absolute elevations.
                            If TypeOf (srfSuraces) Is TinSurface Then

                                Dim sfcTinSurf As TinSurface = srfSuraces

                                For Each surVertex As TinSurfaceVertex In sfcTinSurf.Vertices
                                    ' A vertex matches when its Z is within 1e-8 of the extreme,
                                    ' so several vertices at the same peak or pit elevation each
                                    ' get a label.
                                    If DotNetSupp.GenDouble.FuzzEqual(surVertex.Location.Z, dblMaxEle, 0.00000001) Then
                                        lstElevPts.Add(surVertex.Location)
                                    End If
                                Next surVertex

                            ElseIf TypeOf (srfSuraces) Is GridSurface Then

                                Dim gsfGridSurf As GridSurface = srfSuraces
                                ' Only valid cells are checked, and each corner is compared on its
                                ' own. Neighbouring cells share corners, so the same point can be
                                ' collected up to four times before PurgeDups runs.
                                For Each gsfGridCell As GridSurfaceCell In gsfGridSurf.Cells
                                    If gsfGridCell.IsValid = True Then

                                        Dim Pt01 As Autodesk.AutoCAD.Geometry.Point3d = gsfGridCell.BottomLeftVertex.Location
                                        Dim Pt02 As Autodesk.AutoCAD.Geometry.Point3d = gsfGridCell.TopLeftVertex.Location
                                        Dim Pt03 As Autodesk.AutoCAD.Geometry.Point3d = gsfGridCell.TopRightVertex.Location
                                        Dim Pt04 As Autodesk.AutoCAD.Geometry.Point3d = gsfGridCell.BottomRightVertex.Location

                                        If DotNetSupp.GenDouble.FuzzEqual(Pt01.Z, dblMaxEle, 0.00000001) Then
                                            lstElevPts.Add(Pt01)
                                        End If
                                        If DotNetSupp.GenDouble.FuzzEqual(Pt02.Z, dblMaxEle, 0.00000001) Then
                                            lstElevPts.Add(Pt02)
                                        End If
                                        If DotNetSupp.GenDouble.FuzzEqual(Pt03.Z, dblMaxEle, 0.00000001) Then
                                            lstElevPts.Add(Pt03)
                                        End If
                                        If DotNetSupp.GenDouble.FuzzEqual(Pt04.Z, dblMaxEle, 0.00000001) Then
                                            lstElevPts.Add(Pt04)
                                        End If
                                    End If
                                Next gsfGridCell

                            End If

                            ' Both surface types feed the same list, and labels are created only
                            ' from the list left after PurgeDups.
                            SupExtPoint3d.PurgeDups(lstElevPts, False)

                            For Each pt3dLable As Point3d In lstElevPts
                                SurfaceElevationLabel.Create(oidSurface, SupExtPoint3d.To2D(pt3dLable))
                            Next pt3dLable

                        Case "Import"

                            Using ofd As New System.Windows.Forms.OpenFileDialog
                                ' FilterIndex is 1-based and sets both the separator and the
                                ' column order: 1 is X,Y,Z with commas, 2 is X Y Z with spaces or
                                ' tabs, 3 is Y,X,Z with commas and 4 is Y X Z with spaces or tabs.
                                ' All four share the same extensions, so the chosen filter, not
                                ' the file name, decides the format.
                                ofd.Filter = "Ascii X,Y,Z File|*.asc;*.csv;*.txt|Ascii X Y Z File|*.asc;*.csv;*.txt|Ascii Y,X,Z File|*.asc;*.csv;*.txt|Ascii Y X Z File|*.asc;*.csv;*.txt"
                                If ofd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                                    Dim strFile As String = ofd.FileName
                                    Using sr01 As StreamReader = New StreamReader(strFile, System.Text.Encoding.Default)
                                        ' Reads until Peek returns -1 at end of file, making at
                                        ' most one label per line.
                                        Do While sr01.Peek >= 0
                                            Dim line As String = sr01.ReadLine()
                                            Dim lst01 As List(Of String) = New List(Of String)
                                            Select Case ofd.FilterIndex
                                                Case 1, 3
                                                    lst01.AddRange(line.Split(","c))  'Parse each line and do calculations
                                                Case 2, 4
                                                    ' Tabs become spaces and the line goes through
                                                    ' StripDouble before it is split on single spaces,
                                                    ' so the field-count check below depends on how the
                                                    ' separators were normalized.
                                                    line = DotNetSupp.GenStrings.StripDouble(line.Replace(vbTab, " "))
                                                    lst01.AddRange(line.Split(" "c))  'Parse each line and do calculations
                                            End Select

                                            Dim dblNor As Double
                                            Dim dblEst As Double
                                            Dim dblElev As Double
                                            ' Lines that do not split into exactly three numeric
                                            ' fields, such as blank lines or headers, are skipped.
                                            If lst01.Count = 3 AndAlso lst01.TrueForAll(Function(s) IsNumeric(s)) Then
                                                Select Case ofd.FilterIndex
                                                    Case 1, 2
                                                        dblNor = lst01(1)
                                                        dblEst = lst01(0)
                                                    Case 3, 4
                                                        dblNor = lst01(0)
                                                        dblEst = lst01(1)
                                                End Select
                                                ' The third field must be numeric to pass the check,
                                                ' but the label shows the surface elevation at that
                                                ' XY, and this value is not used further.
                                                dblElev = lst01(2)
                                                Dim pt3d As Point2d = New Point2d(dblEst, dblNor)

                                                'Add Spot Label(s) to Surface.
                                                Dim oidSpotLabel As ObjectId = SurfaceElevationLabel.Create(oidSurface, pt3d)
                                            End If
                                        Loop
                                        sr01.Close()
                                    End Using
                                End If
                            End Using

                        Case "Rotate"

                            Dim tvsElevLable(0) As TypedValue
                            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Spot Elevations ...")
                            tvsElevLable.SetValue(New TypedValue(DxfCode.Start, "AECC_SURFACE_ELEVATION_LABEL"), 0)
                            Dim sedElevLable As New SelectionFilter(tvsElevLable)
                            Dim sesElevLables As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(sedElevLable)

                            If sesElevLables.Status = PromptStatus.OK Then

                                ' The ids are copied into a list so its count can size the
                                ' progress meter and either rotation method can walk the same set.
                                Dim lstElevLables As New List(Of ObjectId)(sesElevLables.Value.GetObjectIds)

                                Dim dosRelAng As New PromptDoubleOptions(vbCrLf & "DS> Relative Rotation Angle:")
                                ' The relative angle is in degrees. It is converted to radians and
                                ' added on top of whatever rotation each label ends up with; 0
                                ' leaves the rotations as the method sets them.
                                dosRelAng.DefaultValue = 0.0
                                Dim dreRelAng As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(dosRelAng)
                                If dreRelAng.Status = PromptStatus.OK Then

                                    Dim kwsRotMeth As New PromptKeywordOptions(vbCrLf & "DS> Rotate Option:")
                                    kwsRotMeth.Keywords.Add("Figures")
                                    kwsRotMeth.Keywords.Add("Snap")
                                    kwsRotMeth.AllowNone = True
                                    ' Figures aligns labels with picked linear objects and Snap
                                    ' uses object snaps at each label; the last choice becomes the
                                    ' default.
                                    kwsRotMeth.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools",
                                                                                                        sCmdName, "MthOpt", "Figures")
                                    Dim ksrRotMeth As PromptResult = SupExtEditor.ActEdt.GetKeywords(kwsRotMeth)
                                    If ksrRotMeth.Status = PromptStatus.OK Then

                                        DotNetSupp.GenRegistry.RegPutValue("C3DTools",
                                                                              sCmdName, "MthOpt", ksrRotMeth.StringResult)

                                        Select Case ksrRotMeth.StringResult

                                            Case "Figures"

                                                Dim lstFilter As List(Of TypedValue) = New List(Of TypedValue)
                                                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Direction Figures ...")
                                                ' The DXF filter admits arcs, lines, polylines,
                                                ' splines and multilines, plus Civil 3D feature
                                                ' lines, survey figures, corridor feature lines and
                                                ' catchments, as direction figures.
                                                lstFilter.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT," &
                                                                                     "AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))

                                                Dim sfdCopy As New SelectionFilter(lstFilter.ToArray)
                                                Dim slsCopy As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(sfdCopy)
                                                If slsCopy.Status = PromptStatus.OK Then

                                                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", lstElevLables.Count)

                                                    For Each oidElevLabel As ObjectId In lstElevLables

                                                        ' Every label is opened for write, but only those
                                                        ' whose FeatureId matches the picked surface are
                                                        ' changed; the others just advance the progress
                                                        ' meter.
                                                        Dim sedSurLabel As SurfaceElevationLabel = oidElevLabel.GetObject(OpenMode.ForWrite)
                                                        Dim oidElevLabelBase As ObjectId = sedSurLabel.FeatureId
                                                        If oidElevLabelBase.Equals(oidSurface) Then

                                                            ' The label's 2D anchor is turned into a 3D point
                                                            ' because GetClosestPointTo and the snaps take
                                                            ' Point3d.
                                                            Dim pt3dLabel As Point3d = SupExtPoint2d.To3D(sedSurLabel.Location)

                                                            For Each oidFigure As ObjectId In slsCopy.Value.GetObjectIds

                                                                Dim entEmt As Curve = TryCast(oidFigure.GetObject(OpenMode.ForRead), Curve)
                                                                If entEmt Is Nothing Then Continue For

                                                                Dim pt3dClosPoint As Point3d = entEmt.GetClosestPointTo(pt3dLabel, False)
                                                                Dim dblDistance As Double = SupExtPoint3d.DistanceTo(pt3dClosPoint, pt3dLabel, False)
                                                                Dim dblTolerance As Double = 0.0001
                                                                ' A label must lie on a figure, with its closest
                                                                ' point within 0.0001 units. The first figure that
                                                                ' qualifies sets the rotation and ends the search,
                                                                ' and a label touching no figure keeps its rotation.
                                                                If dblDistance < dblTolerance Then
                                                                    ' GetClosestPointTo needs a Curve. Figures that are
                                                                    ' not curves are skipped above.
                                                                    Dim dblDirAng As Double = SupExtCurve.DirectionAtPoint(entEmt, pt3dClosPoint, 0.1)
                                                                    ' The direction from DirectionAtPoint is converted
                                                                    ' by Azimuth2Math before it is stored as
                                                                    ' RotationAngle.
                                                                    sedSurLabel.RotationAngle = DotNetSupp.GenMath.Azimuth2Math(dblDirAng)
                                                                    Exit For
                                                                End If

                                                            Next oidFigure

                                                            If dreRelAng.Value.Equals(0.0) = False Then
                                                                ' Example: a label left at 0.5 rad with a relative
                                                                ' angle of 90 ends at about 0.5 + 1.5708 = 2.0708
                                                                ' rad. The addition applies even when no figure
                                                                ' matched, and running the option again adds it
                                                                ' again.
                                                                Dim dblAngle As Double = sedSurLabel.RotationAngle + DotNetSupp.GenDouble.ToRadians(dreRelAng.Value)
                                                                sedSurLabel.RotationAngle = dblAngle
                                                            End If

                                                        End If

                                                        ' The progress meter advances once per selected
                                                        ' label, including skipped ones, so it ends at the
                                                        ' count given to ProgressInit.
                                                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                                                    Next oidElevLabel

                                                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                                                End If

                                            Case "Snap"

                                                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", lstElevLables.Count)

                                                For Each oidElevLabel As ObjectId In lstElevLables

                                                    Dim sedSurLabel As SurfaceElevationLabel = oidElevLabel.GetObject(OpenMode.ForWrite)
                                                    Dim oidElevLabelBase As ObjectId = sedSurLabel.FeatureId
                                                    If oidElevLabelBase.Equals(oidSurface) Then

                                                        'Set rotation angle from snapped 2D point to nearest snapped 2D point(snap only works in 2D).
                                                        Dim pt3dLabel As Point3d = SupExtPoint2d.To3D(sedSurLabel.Location)
                                                        ' Any failure while snapping or computing the angle
                                                        ' is swallowed, so that label keeps its rotation
                                                        ' before the relative angle is added.
                                                        Try
                                                            ' A nearest snap from the label's point finds a
                                                            ' point on nearby geometry, and an endpoint snap
                                                            ' from there finds an end of that object; the
                                                            ' label's rotation becomes the angle from the first
                                                            ' point to the second.
                                                            Dim pt3dSnapNear As Point3d = SupExtEditor.ActEdt.Snap("_NEA", pt3dLabel)   'Keep on the XY plane.
                                                            Dim pt3dSnapEnd As Point3d = SupExtEditor.ActEdt.Snap("_END", pt3dSnapNear)
                                                            Dim dblAngle As Double = SupExtMath.AngleMath(pt3dSnapNear, pt3dSnapEnd)
                                                            sedSurLabel.RotationAngle = dblAngle
                                                        Catch ex As System.Exception
                                                        End Try

                                                        If dreRelAng.Value.Equals(0.0) = False Then
                                                            Dim dblAngle As Double = sedSurLabel.RotationAngle + DotNetSupp.GenDouble.ToRadians(dreRelAng.Value)
                                                            sedSurLabel.RotationAngle = dblAngle
                                                        End If

                                                    End If

                                                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                                                Next oidElevLabel

                                                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                                        End Select

                                    End If
                                End If
                            End If

                        Case "Stats"

                            Dim lstFilter As List(Of TypedValue) = New List(Of TypedValue)

                            ' The number format for the template values is built by FormatStr from
                            ' the drawing's linear units setting.
                            Dim strLftUnit As String = DotNetSupp.GenFormat.FormatStr(SupExtDatabase.ActDbs.Lunits, False)

                            ' The MText template defaults to three paragraphs; \P is the MText
                            ' paragraph break, and [Min], [Max] and [Avg] are the tokens filled
                            ' with values.
                            Dim strStaTmpl As String = DotNetSupp.GenRegistry.RegGetValue("C3DTools", sCmdName,
                                                                           "StaTpl", "Min: [Min]\PMax: [Max]\PAvg: [Avg]")
                            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Elevation Labels ...")
                            lstFilter.Add(New TypedValue(DxfCode.Start, "AECC_SURFACE_ELEVATION_LABEL"))
                            Dim sfdTemp01 As New SelectionFilter(lstFilter.ToArray)
                            Dim slsLabSel As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(sfdTemp01)
                            If slsLabSel.Status = PromptStatus.OK Then

                                Dim lstLvlVals As New List(Of Double)

                                For Each oidLabel As ObjectId In slsLabSel.Value.GetObjectIds

                                    Dim sedLabel As SurfaceElevationLabel = tas.GetObject(oidLabel, OpenMode.ForRead)
                                    Dim oidBase As ObjectId = sedLabel.FeatureId
                                    ' As in Export, values come from the surface at each label's
                                    ' XY; labels of other surfaces are left out and only set the
                                    ' warning.
                                    If oidBase = oidSurface Then
                                        Dim ptiLoc As Point2d = sedLabel.Location
                                        Dim dblElev As Double = srfSuraces.FindElevationAtXY(ptiLoc.X, ptiLoc.Y)
                                        lstLvlVals.Add(dblElev)
                                    Else
                                        strMsg = "DS> One or more labels did not belong to the selected surface."
                                    End If

                                Next oidLabel

                                ' These echoes show the raw statistics unformatted; the template
                                ' values below use strLftUnit instead.
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Minimum:" &
                                                           DotNetSupp.GenDouble.Minimum(lstLvlVals), True)
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Maximum:" &
                                                           DotNetSupp.GenDouble.Maximum(lstLvlVals), True)
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Average:" &
                                                           DotNetSupp.GenDouble.Average(lstLvlVals), True)
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Template:" & strStaTmpl, True)

                                Dim pdoBegPnt As New Autodesk.AutoCAD.EditorInput.PromptPointOptions(vbLf & "DS> Label Point:")
                                ' Choosing the Template keyword instead of a point edits and saves
                                ' the template but places no text in this run; the new template
                                ' becomes the default next time.
                                pdoBegPnt.Keywords.Add("Template")

                                Dim resLblPnt As Autodesk.AutoCAD.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(pdoBegPnt)

                                'Point selected.
                                If resLblPnt.Status = PromptStatus.OK Then

                                    ' Each call is given the template, one token and that
                                    ' statistic formatted with strLftUnit; the template is then
                                    ' added as MText at the picked point in the current space.
                                    DotNetSupp.GenStrings.ContainsReplace(strStaTmpl, "[Min]",
                                                                              DotNetSupp.GenDouble.Minimum(lstLvlVals).ToString(strLftUnit))
                                    DotNetSupp.GenStrings.ContainsReplace(strStaTmpl, "[Max]",
                                                                              DotNetSupp.GenDouble.Maximum(lstLvlVals).ToString(strLftUnit))
                                    DotNetSupp.GenStrings.ContainsReplace(strStaTmpl, "[Avg]",
                                                                              DotNetSupp.GenDouble.Average(lstLvlVals).ToString(strLftUnit))

                                    Dim mtxMText As MText = SupExtBlockRec.AddMtext(SupExtEditor.ActSpc, resLblPnt.Value, strStaTmpl)
                                ElseIf resLblPnt.Status = PromptStatus.Keyword Then

                                    Select Case resLblPnt.StringResult
                                        Case "Template"
                                            Dim pdpTemp01 As New PromptStringOptions(vbCrLf & "DS> Template:")
                                            pdpTemp01.DefaultValue = strStaTmpl
                                            Dim prpTemp01 As PromptResult = SupExtEditor.ActEdt.GetString(pdpTemp01)
                                            If prpTemp01.Status = PromptStatus.OK Then
                                                strStaTmpl = prpTemp01.StringResult
                                                DotNetSupp.GenRegistry.RegPutValue("C3DTools",
                                                                                      sCmdName, "StaTpl", strStaTmpl)
                                            End If

                                    End Select

                                End If

                            End If

                    End Select

                End If

                ' The commit runs whether or not a branch finished, so anything created before a
                ' later prompt was cancelled is kept.
                tas.Commit()

            End Using

            ' The warning is echoed once however many labels belonged to other surfaces, since
            ' strMsg is only ever set to the same text.
            If strMsg.Length > 0 Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt, strMsg, True)
            End If

            ' Removes the extents outline drawn before the option prompt; this runs only when a
            ' surface was picked.
            SupExtEditor.DrawClear(SupExtEditor.ActEdt)

        End If

    End Sub


End Module
