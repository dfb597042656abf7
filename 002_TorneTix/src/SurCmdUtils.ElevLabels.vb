' Runs one interactive command that creates, copies, exports, imports, rotates and reports
' elevation labels for a single picked TIN or grid surface. The user picks the surface, its
' extents are outlined on screen, and one top-level keyword chooses the branch that runs. Every
' branch works inside one transaction, which is committed at the end whichever branch ran, even
' when the user cancels partway. Each keyword choice and most entered values are written back to
' the registry under the SurElvLab key, so they become the next run's defaults. Warnings about
' labels that belong to another surface are collected in ErrStr and echoed only after the
' transaction closes.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports System.Data
Imports System.Collections.Generic
Imports DotNetSupp

Partial Public Module SurCmdUtils

#Region "Labels"

#Region "ElevLabels"

    ''' <summary>
    ''' The selected surface's ObjectId (SurfOid) is the target of every label this command creates.
    ''' It is also the test that decides which selected labels are exported, counted, rotated or
    ''' left alone.
    ''' </summary>
    Sub ElevLabels()

        SetCommandHelp(ActEdt, "")

        ' initialize registry key
        Dim regKey As String = "SurElvLab"

        ' make sure what we select is a surface
        Dim EntOpt As New PromptEntityOptions(vbLf & "DS> Select Surface: ")
        EntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Passing True makes each class an exact match, so only TinSurface and GridSurface objects
        ' themselves pass the pick, not classes derived from them.
        EntOpt.AddAllowedClass(GetType(TinSurface), True)
        EntOpt.AddAllowedClass(GetType(GridSurface), True)
        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(EntOpt)
        ' A cancelled or empty pick ends the command before any transaction is started, so nothing
        ' is drawn that would need clearing.
        If EntRes.Status <> PromptStatus.OK Then Exit Sub
        Dim ErrStr As String = ""

        ' variable needed
        Dim OutOid(0) As TypedValue
        Dim SurfOid As ObjectId = EntRes.ObjectId
        Dim AcDb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        ' work with selected objects
        Using trx As Transaction = AcDb.TransactionManager.StartTransaction
            ' get the surface object
            Dim tinSurf As Autodesk.Civil.DatabaseServices.Surface = trx.GetObject(SurfOid, OpenMode.ForRead)

            ' get the surface extents
            Dim surfExts As Extents3d = tinSurf.GeometricExtents
            ' The rectangle spans the surface's minimum and maximum extents. It marks where the
            ' surface lies while the later prompts are answered, and DrawClear at the end is
            ' called after it.
            DrawRectangle(ActEdt, surfExts.MinPoint, surfExts.MaxPoint, 4)

            ' keyword options
            Dim KeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Option ")
            KeyOpt.Keywords.Add("Add")
            KeyOpt.Keywords.Add("Bounds")
            KeyOpt.Keywords.Add("Convert")
            KeyOpt.Keywords.Add("Duplicate")
            KeyOpt.Keywords.Add("Export")
            KeyOpt.Keywords.Add("High")
            KeyOpt.Keywords.Add("Import")
            KeyOpt.Keywords.Add("Low")
            KeyOpt.Keywords.Add("Rotate")
            KeyOpt.Keywords.Add("Stats")
            ' The default keyword is whatever was chosen last time, and "Add" is used on a first
            ' run. The new choice is stored before its branch runs, so it is kept even if that
            ' branch is then cancelled.
            KeyOpt.Keywords.Default = _
            RegGetValue("C3DTools", regKey, "PriOpt", "Add")
            Dim ResKey As PromptResult = ActEdt.GetKeywords(KeyOpt)
            If ResKey.Status = PromptStatus.OK Then

                RegPutValue("C3DTools", regKey, "PriOpt", ResKey.StringResult)
                Select Case ResKey.StringResult

                    Case "Add"
                        Dim BldOpt As New PromptKeywordOptions(vbLf & "DS> Option:")
                        BldOpt.Keywords.Add("Alignment")
                        BldOpt.Keywords.Add("Objects")
                        BldOpt.AllowNone = True
                        ' The sub-option defaults to the last one used, and "Objects" is used when
                        ' nothing has been stored yet.
                        BldOpt.Keywords.Default = RegGetValue("C3DTools", regKey, "AddOpt", "Objects")
                        Dim ResBld As PromptResult = ActEdt.GetKeywords(BldOpt)
                        If ResBld.Status <> PromptStatus.OK Then Exit Select
                        RegPutValue("C3DTools", regKey, "AddOpt", ResBld.StringResult)
                        Select Case ResBld.StringResult

                            Case "Alignment"   ' Select Alignment ---------------------------------------------

                                Dim AlnInf As Alignments.AlignInfo = _
                                Alignments.SelectAlignment()
                                ' An invalid horizontal ObjectId is how this code detects that no
                                ' alignment was chosen, so the branch ends with nothing created.
                                If Not AlnInf.HorOid.IsValid Then Exit Select

                                ' Begin Station
                                Dim OptBeg As New PromptDoubleOptions(vbCrLf & "DS> Begin Station:")
                                OptBeg.DefaultValue = AlnInf.BegSta
                                Dim ResBeg As PromptDoubleResult = ActEdt.GetDouble(OptBeg)
                                If ResBeg.Status <> PromptStatus.OK Then Exit Select

                                ' Ending Station
                                Dim OptEnd As New PromptDoubleOptions(vbCrLf & "DS> Ending Station:")
                                OptEnd.DefaultValue = AlnInf.EndSta
                                Dim ResEnd As PromptDoubleResult = ActEdt.GetDouble(OptEnd)
                                If ResEnd.Status <> PromptStatus.OK Then Exit Select

                                ' Station Increment
                                Dim OptInc As New PromptDoubleOptions(vbCrLf & "DS> Station Interval:")
                                ' The interval defaults to the last value used, or 25.0. Zero is
                                ' refused because a zero Step would never advance the station loop
                                ' below.
                                OptInc.DefaultValue = RegGetValue("C3DTools", regKey, "StaInt", 25.0)
                                OptInc.AllowZero = False
                                Dim ResInc As PromptDoubleResult = ActEdt.GetDouble(OptInc)
                                If ResInc.Status <> PromptStatus.OK Then Exit Select

                                ' Offsets List
                                Dim OptOfsLst As New PromptStringOptions(vbCrLf & "DS> Offsets (Comma Separated):")
                                OptOfsLst.DefaultValue = RegGetValue("C3DTools", regKey, "OfsLst", "-10.0,0.0,10.0")
                                Dim ResOfsLst As PromptResult = ActEdt.GetString(OptOfsLst)
                                If ResOfsLst.Status <> PromptStatus.OK Then Exit Select
                                Dim EntLst As New List(Of Point3d)

                                ' Save specific registry values
                                RegPutValue("C3DTools", regKey, "StaInt", ResInc.Value)
                                ' Interval and offsets are saved only after all four prompts
                                ' succeed, so a cancelled run leaves the previous defaults in
                                ' place.
                                RegPutValue("C3DTools", regKey, "OfsLst", ResOfsLst.StringResult)

                                ' Process info
                                Dim OfsLst As New List(Of String)(ResOfsLst.StringResult.Split(New Char() {CChar(",")}))

                                Dim BegSta As Double = ResBeg.Value
                                Dim EndSta As Double = ResEnd.Value
                                Dim StaInt As Double = ResInc.Value

                                Dim a As Double
                                Dim ang As Double = 0
                                Dim nn, ee As Double
                                Dim nn1, ee1 As Double
                                Dim nn2, ee2 As Double

                                ' VB evaluates the bounds and step once. With begin 0, end 100 and
                                ' interval 25, stations 0, 25, 50, 75 and 100 are labelled. With
                                ' end 110 the last station is still 100, because the next step
                                ' would pass the end. If the end is below the begin and the
                                ' interval is positive, the loop body never runs.
                                For a = BegSta To EndSta Step StaInt

                                    ' Resetting for each station means a station whose side points
                                    ' cannot be located gets an angle of 0. It does not keep the
                                    ' angle of the previous station.
                                    ang = 0   ' Initialize station perp angle

                                    ' Calc perp angle
                                    If Alignments.PointLocation(AlnInf.HorOid, a, -1, nn1, ee1) AndAlso Alignments.PointLocation(AlnInf.HorOid, a, 1, nn2, ee2) Then
                                        ' Two points are taken at offsets -1 and +1 on either side
                                        ' of the alignment at the same station. The angle between
                                        ' them runs across the alignment, so labels at that
                                        ' station line up with the cross-section.
                                        ang = AngleMath(ee1, nn1, ee2, nn2)
                                    End If

                                    ' Enumerate Offsets
                                    For Each ofs As String In OfsLst
                                        ' Each comma-separated entry is converted separately. With
                                        ' the default "-10.0,0.0,10.0" and the five stations
                                        ' above, up to fifteen labels are made. An offset that
                                        ' PointLocation cannot resolve is skipped without a label.
                                        If Alignments.PointLocation(AlnInf.HorOid, a, GenStrings.ToDouble(ofs), nn, ee) Then

                                            ' Point2d takes X then Y, so easting goes into X and
                                            ' northing into Y to match drawing coordinates.
                                            Dim p As New Point2d(ee, nn)
                                            Dim elevLabelId As ObjectId = SurfaceElevationLabel.Create(SurfOid, p)

                                            ' The new label is opened through the active
                                            ' transaction so its rotation can be set. The rotation
                                            ' is committed with the label at the end of the
                                            ' command.
                                            Dim ElevLabel As SurfaceElevationLabel = elevLabelId.GetObject(OpenMode.ForWrite)
                                            ElevLabel.RotationAngle = ang

                                        End If
                                    Next

                                Next

                            ' Each selected object is turned into a list of points by Points().
                            ' Those lists are merged, and one label is placed at each distinct
                            ' point.
                            Case "Objects"   ' Select Objects -------------------------------------------------

                                Dim OptSet As PromptSelectionResult = ActEdt.GetSelection
                                If OptSet.Status <> PromptStatus.OK Then Exit Select

                                ' Get the increment of points along the drawing object
                                Dim OptDst As New PromptDistanceOptions(vbCrLf & "DS> Increment Distance (0.0 for Vertices)")
                                ' Zero is allowed because zero asks for vertex points only, as the
                                ' prompt says. Negative spacing is refused.
                                OptDst.AllowZero = True : OptDst.AllowNegative = False : OptDst.AllowNone = True
                                OptDst.DefaultValue = RegGetValue("C3DTools", regKey, "AddInc", 0.0)
                                Dim ResDst As PromptDoubleResult = ActEdt.GetDistance(OptDst)
                                If ResDst.Status <> PromptStatus.OK Then Exit Select

                                Dim EntLst As New List(Of Point3d)
                                Dim Inc As Double = ResDst.Value
                                RegPutValue("C3DTools", regKey, "AddInc", Inc)

                                ' First get all the points needed
                                Dim OidCol As New ObjectIdCollection(OptSet.Value.GetObjectIds)
                                For Each Oid As ObjectId In OidCol
                                    ' Points() is given each object opened for read together with
                                    ' the spacing. Its result is added to one combined list, so a
                                    ' vertex shared by two touching objects appears twice before
                                    ' the purge.
                                    Dim CurLst As List(Of Point3d) = Points(Oid.GetObject(OpenMode.ForRead), Inc)
                                    EntLst.AddRange(CurLst.ToArray)
                                Next

                                ' Purge out the duplicates
                                PurgeDups(EntLst, False)

                                ' Add Spot Elevations
                                For Each p As Point3d In EntLst
                                    Dim elevLabelId As ObjectId = SurfaceElevationLabel.Create(SurfOid, To2D(p))
                                Next

                            Case Else

                        End Select

                    ' The source objects' insertion or location points are used for new labels on
                    ' the selected surface. The source objects may also be erased.
                    Case "Convert"   ' Convert Objects ----------------------------------------------------

                        ActEdt.WriteMessage(vbLf & "DS> Select Nodal Objects ...")
                        ' The filter limits selection to COGO points, block inserts, MText, points
                        ' and single-line text, which are the types handled in the loop below.
                        OutOid.SetValue(New TypedValue(CInt(DxfCode.Start), "AECC_COGO_POINT,INSERT,MTEXT,POINT,TEXT"), 0)
                        Dim OptFil As New SelectionFilter(OutOid)
                        Dim OptSet As PromptSelectionResult = ActEdt.GetSelection(OptFil)
                        If OptSet.Status <> PromptStatus.OK Then Exit Select
                        Dim OidCol As New ObjectIdCollection(OptSet.Value.GetObjectIds)

                        ' Erase Objects
                        Dim Era As Boolean = IIf(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DELOBJ") = 0, False, True)

                        ' enumerate setting a spot
                        For Each Oid As ObjectId In OidCol

                            Dim p2d As Point2d = Point2d.Origin
                            ' Each entity is opened for write here because it may be erased after
                            ' its label is created.
                            Dim Ent As Autodesk.AutoCAD.DatabaseServices.Entity = trx.GetObject(Oid, OpenMode.ForWrite)
                            If TypeOf Ent Is BlockReference Then
                                p2d = To2D(CType(Ent, BlockReference).Position)
                            ElseIf TypeOf Ent Is MText Then
                                p2d = To2D(CType(Ent, MText).Location)
                            ElseIf TypeOf Ent Is DBPoint Then
                                p2d = To2D(CType(Ent, DBPoint).Position)
                            ElseIf TypeOf Ent Is DBText Then
                                p2d = To2D(CType(Ent, DBText).Position)
                            ElseIf TypeOf Ent Is CogoPoint Then
                                Dim Cgp As CogoPoint = trx.GetObject(Oid, OpenMode.ForWrite)
                                ' COGO points give their position as Easting and Northing, which
                                ' go into X and Y in the same order used elsewhere.
                                p2d = New Point2d(Cgp.Easting, Cgp.Northing)
                            End If

                            ' make sure we have have a valid point
                            If p2d <> Point2d.Origin Then
                                Dim elevLabelId As ObjectId = SurfaceElevationLabel.Create(SurfOid, p2d)
                                If Era Then Ent.Erase()
                            End If

                        Next

                    ' Labels from other surfaces are recreated on the selected surface at the same
                    ' positions and with the same display settings. Their original layers can then
                    ' be frozen.
                    Case "Duplicate"   ' Duplicate labels -------------------------------------------------

                        ' get the spot elevation labels
                        OutOid.SetValue(New TypedValue(CInt(DxfCode.Start), "AECC_SURFACE_ELEVATION_LABEL"), 0)
                        ActEdt.WriteMessage(vbLf & "DS> Select Spot Elevations ...")
                        Dim OptFil As New SelectionFilter(OutOid)
                        Dim OptSet As PromptSelectionResult = ActEdt.GetSelection(OptFil)
                        If OptSet.Status <> PromptStatus.OK Then Exit Select

                        ' Freeze original layer
                        Dim DupFrz As New PromptKeywordOptions(vbLf & "DS> Freeze Original Layers:")
                        DupFrz.Keywords.Add("Yes") : DupFrz.Keywords.Add("No") : DupFrz.AllowNone = True
                        DupFrz.Keywords.Default = RegGetValue("C3DTools", regKey, "DupFrz", "Yes")
                        Dim DupRes As PromptResult = ActEdt.GetKeywords(DupFrz)
                        ' The freeze answer is read before anything is copied, so cancelling here
                        ' leaves the drawing unchanged.
                        If DupRes.Status <> PromptStatus.OK Then Exit Select
                        Dim FrzLst As New List(Of ObjectId)
                        RegPutValue("C3DTools", regKey, "DupFrz", DupRes.StringResult)

                        ' copy labels of other surfaces onto the selected surface
                        For Each Oid As ObjectId In OptSet.Value.GetObjectIds
                            Dim Swp As SurfaceElevationLabel = Oid.GetObject(OpenMode.ForRead)
                            ' A label already attached to the selected surface is not copied. Its
                            ' layer is still gathered, so it can be frozen too.
                            If Not Swp.FeatureId.Equals(SurfOid) Then
                                ' Create attaches the new label to the selected surface, so its
                                ' elevation comes from that surface even though the position and
                                ' settings are copied.
                                Dim SwpOid As ObjectId = SurfaceElevationLabel.Create(SurfOid, Swp.Location)
                                Dim SwpWrt As SurfaceElevationLabel = SwpOid.GetObject(OpenMode.ForWrite)
                                SwpWrt.StyleId = Swp.StyleId
                                SwpWrt.AnchorMarkerStyleId = Swp.AnchorMarkerStyleId
                                SwpWrt.AnchorMarkerRotationAngle = Swp.AnchorMarkerRotationAngle
                                SwpWrt.LeaderAttachment = Swp.LeaderAttachment
                                SwpWrt.LeaderTailVisibility = Swp.LeaderTailVisibility
                                SwpWrt.LeaderVisibility = Swp.LeaderVisibility
                                SwpWrt.Mask = Swp.Mask
                                SwpWrt.RotationAngle = Swp.RotationAngle
                                SwpWrt.LabelLocation = Swp.LabelLocation
                                SwpWrt.Pinned = Swp.Pinned
                                ' Every copy goes on the current layer. The freeze step skips that
                                ' layer, so the copies stay visible.
                                SwpWrt.LayerId = ActDbs.Clayer
                            End If
                            ' CheckAdd is called for every selected label, so FrzLst holds the
                            ' layers of all selected labels, whether they were copied or not.
                            CheckAdd(FrzLst, Swp.LayerId)
                        Next

                        ' Any answer other than "Yes" stops here with the copies already created.
                        If DupRes.StringResult <> "Yes" Then Exit Select
                        Dim LayId As ObjectId = AcDb.LayerTableId
                        Dim LayTab As LayerTable = LayId.GetObject(OpenMode.ForRead)
                        ' The current layer is skipped because AutoCAD does not allow the current
                        ' layer to be frozen.
                        For Each LayId In FrzLst
                            If LayId.Equals(AcDb.Clayer) Then Continue For
                            Dim LayRecTab As LayerTableRecord = LayId.GetObject(OpenMode.ForWrite)
                            LayRecTab.IsFrozen = True
                        Next

                    ' Writes one line per selected label that belongs to the selected surface. The
                    ' elevation is read from the surface at the label's location, not from the
                    ' label's text.
                    Case "Export" ' Export Labels ---------------------------------------------------------

                        ' get labels from the same surface
                        OutOid.SetValue(New TypedValue(CInt(DxfCode.Start), "AECC_SURFACE_ELEVATION_LABEL"), 0)
                        ActEdt.WriteMessage(vbLf & "DS> Select Spot Elevations ...")
                        Dim OptFil As New SelectionFilter(OutOid)
                        Dim OptSet As PromptSelectionResult = ActEdt.GetSelection(OptFil)
                        If OptSet.Status <> PromptStatus.OK Then Exit Select
                        Dim OidCol As New ObjectIdCollection(OptSet.Value.GetObjectIds)

                        Using DlgOpn As New System.Windows.Forms.SaveFileDialog
                            DlgOpn.Filter = "All Supported Formats|*.auf;*.csv|Autodesk Uploadable File (*.auf)|*.auf|Comma Separated Values File (*.csv)|*.csv"
                            DlgOpn.Title = "Specify Output File"
                            DlgOpn.DefaultExt = "csv"
                            ' The suggested file name is the drawing's full path with its
                            ' extension changed to .csv, so the export lands beside the drawing by
                            ' default.
                            DlgOpn.FileName = System.IO.Path.ChangeExtension(DwgFull(ActEdt), ".csv")
                            If DlgOpn.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Exit Select
                            Dim StrFil As String = DlgOpn.FileName
                            ' For example, "C:\x\site.auf" becomes "AUF". Only AUF and CSV produce
                            ' output lines. Any other extension still creates or empties the file,
                            ' because the writer opens with append set to False.
                            Dim ExtFil As String = System.IO.Path.GetExtension(StrFil).Replace(".", "").ToUpper

                            Using StrWrt As New System.IO.StreamWriter(StrFil, False, System.Text.Encoding.Default)

                                For Each Oid As ObjectId In OidCol
                                    Dim Swp As SurfaceElevationLabel = trx.GetObject(Oid, OpenMode.ForRead)
                                    If Swp.FeatureId = SurfOid Then
                                        Dim p As Point2d = Swp.Location
                                        Dim elev As Double = tinSurf.FindElevationAtXY(p.X, p.Y)
                                        If ExtFil = "AUF" Then
                                            Dim evtHand As Long = Oid.Handle.Value
                                            ' Commas are removed from the name and description so
                                            ' this free-text field cannot add extra columns to the
                                            ' comma-separated line.
                                            Dim desPnt As String = tinSurf.Name.Replace(",", "") & " - " & tinSurf.Description.Replace(",", "")
                                            ' An AUF line holds the label's handle, then northing
                                            ' (Y) before easting (X), then elevation and
                                            ' description. The invariant culture keeps "." as the
                                            ' decimal separator whatever the machine's regional
                                            ' settings.
                                            StrWrt.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2},{3},{4}", evtHand, p.Y, p.X, elev, desPnt))
                                        ElseIf ExtFil = "CSV" Then
                                            ' A CSV line is easting, northing and elevation in X,
                                            ' Y, Z order.
                                            StrWrt.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}", p.X, p.Y, elev))
                                        End If
                                    Else
                                        ' Labels from another surface are not written. Only one
                                        ' warning is kept however many there are, and it is shown
                                        ' after the transaction ends.
                                        ErrStr = "DS> One or more labels did not belong to the selected surface."
                                    End If
                                Next
                                StrWrt.Close()

                            End Using

                        End Using

                    ' Labels are placed at every surface point whose elevation matches the
                    ' surface's maximum for "High" or its minimum for "Low".
                    Case "High", "Low"  ' Select finds ------------------------------------------------

                        ' get the surface points at the high or low elevation
                        Dim ptLst As New List(Of Point3d)
                        Dim surfGenProp As GeneralSurfaceProperties = tinSurf.GetGeneralProperties
                        ' IIf evaluates both properties before choosing. The choice compares
                        ' against the top-level keyword, which is still in ResKey.
                        Dim hiLoEle As Double = IIf(ResKey.StringResult = "High", surfGenProp.MaximumElevation, surfGenProp.MinimumElevation)
                        If TypeOf tinSurf Is TinSurface Then
                            Dim tinSurfx As TinSurface = CType(tinSurf, TinSurface)
                            For Each tinVertex As TinSurfaceVertex In tinSurfx.Vertices
                                Dim vl As Point3d = tinVertex.Location
                                ' For a TIN each vertex is tested once, and its Z is compared with
                                ' FuzzEqual against the extreme elevation.
                                If FuzzEqual(vl.Z, hiLoEle, 0.00000001) Then ptLst.Add(tinVertex.Location)
                            Next
                        ElseIf TypeOf tinSurf Is GridSurface Then
                            Dim gridSurfx As GridSurface = CType(tinSurf, GridSurface)
                            For Each gridCell As GridSurfaceCell In gridSurfx.Cells
                                ' Only valid cells are read. Their four corners are tested
                                ' separately, so a grid vertex shared by four cells can be added
                                ' up to four times before the purge below.
                                If gridCell.IsValid Then
                                    Dim p1 As Point3d = gridCell.BottomLeftVertex.Location
                                    Dim p2 As Point3d = gridCell.TopLeftVertex.Location
                                    Dim p3 As Point3d = gridCell.TopRightVertex.Location
                                    Dim p4 As Point3d = gridCell.BottomRightVertex.Location
                                    If FuzzEqual(p1.Z, hiLoEle, 0.00000001) Then ptLst.Add(p1)
                                    If FuzzEqual(p2.Z, hiLoEle, 0.00000001) Then ptLst.Add(p2)
                                    If FuzzEqual(p3.Z, hiLoEle, 0.00000001) Then ptLst.Add(p3)
                                    If FuzzEqual(p4.Z, hiLoEle, 0.00000001) Then ptLst.Add(p4)
                                End If
                            Next
                        End If

                        ' Purge out the duplicates
                        PurgeDups(ptLst, False)

                        ' Add Spot Elevations
                        For Each pnt As Point3d In ptLst
                            Dim elevLabelId As ObjectId = SurfaceElevationLabel.Create(SurfOid, To2D(pnt))
                        Next

                    Case "Import"   ' Import ascii file of swp data ---------------------------------

                        Using DlgOpn As New System.Windows.Forms.OpenFileDialog
                            ' FilterIndex is 1-based and follows this list. 1 is comma X,Y,Z, 2 is
                            ' space X Y Z, 3 is comma Y,X,Z and 4 is space Y X Z. The same
                            ' extensions are offered under each choice, so the chosen filter alone
                            ' sets the parsing rules.
                            DlgOpn.Filter = "Ascii X,Y,Z File|*.asc;*.csv;*.txt|Ascii X Y Z File|*.asc;*.csv;*.txt|Ascii Y,X,Z File|*.asc;*.csv;*.txt|Ascii Y X Z File|*.asc;*.csv;*.txt"
                            If DlgOpn.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Exit Select
                            Dim StrFil As String = DlgOpn.FileName
                            Using StrRdr As New System.IO.StreamReader(StrFil, System.Text.Encoding.Default)

                                ' Peek returns -1 at end of file. Reading stops there, and the
                                ' file is otherwise read line by line to the end.
                                While StrRdr.Peek >= 0
                                    Dim StrLin As String = StrRdr.ReadLine
                                    Dim StrLst As New List(Of String)
                                    Select Case DlgOpn.FilterIndex
                                        Case 1, 3
                                            StrLst.AddRange(StrLin.Split(New Char() {","}))
                                        Case 2, 4
                                            ' Tabs become spaces and StripDouble is applied before
                                            ' splitting on single spaces. Without that, runs of
                                            ' spaces would split into empty fields, which fail the
                                            ' numeric test and the three-field count.
                                            StrLin = StripDouble(StrLin.Replace(vbTab, " "))
                                            StrLst.AddRange(StrLin.Split(New Char() {" "}))
                                    End Select


                                    ' Only lines that split into exactly three numeric fields
                                    ' create a label. Blank lines, text lines and lines with
                                    ' more or fewer columns are skipped.
                                    If StrLst.Count = 3 AndAlso StrLst.TrueForAll(Function(s) IsNumeric(s)) Then
                                        Dim Nn, Ee, Ev As Double
                                        ' For the line "100.5,200.25,12.3", filter 1 gives easting
                                        ' 100.5 and northing 200.25. Filter 3 reverses them to
                                        ' northing 100.5 and easting 200.25. The string fields are
                                        ' turned into Double by implicit conversion.
                                        Select Case DlgOpn.FilterIndex
                                            Case 1, 2
                                                Nn = StrLst.Item(1)
                                                Ee = StrLst.Item(0)
                                            Case 3, 4
                                                Nn = StrLst.Item(0)
                                                Ee = StrLst.Item(1)
                                        End Select
                                        Ev = StrLst.Item(2)
                                        Dim p As New Point2d(Ee, Nn)
                                        ' Only the 2D position is passed to Create, so the label
                                        ' shows the surface's elevation at that point and the
                                        ' file's third value does not set it.
                                        Dim elevLabelId As ObjectId = SurfaceElevationLabel.Create(SurfOid, p)
                                    End If

                                End While

                                StrRdr.Close()
                            End Using
                        End Using

                    ' The selected labels are turned to follow nearby linework or snapped
                    ' geometry. A relative angle in degrees is then added.
                    Case "Rotate"  ' labels to object or snap ---------------------------------------------

                        ' get labels from the same surface
                        OutOid.SetValue(New TypedValue(CInt(DxfCode.Start), "AECC_SURFACE_ELEVATION_LABEL"), 0)
                        ActEdt.WriteMessage(vbLf & "DS> Select Spot Elevations ...")
                        Dim OptFil As New SelectionFilter(OutOid)
                        Dim OptSet As PromptSelectionResult = ActEdt.GetSelection(OptFil)
                        If OptSet.Status <> PromptStatus.OK Then Exit Select
                        ' The IDs are copied into a list so its Count can size the progress bar.
                        Dim LblOidLst As New List(Of ObjectId)(OptSet.Value.GetObjectIds)

                        ' Get relative angle
                        Dim OptAng As New PromptDoubleOptions(vbCrLf & "DS> Relative Rotation Angle:")
                        OptAng.DefaultValue = 0.0
                        Dim ResAng As PromptDoubleResult = ActEdt.GetDouble(OptAng)
                        If ResAng.Status <> PromptStatus.OK Then Exit Select

                        ' Rotate Option
                        Dim RotKey As New PromptKeywordOptions(vbCrLf & "DS> Rotate Option:")
                        RotKey.Keywords.Add("Figures")
                        RotKey.Keywords.Add("Snap")
                        RotKey.AllowNone = True
                        RotKey.Keywords.Default = RegGetValue("C3DTools", regKey, "MthOpt", "Figures")
                        Dim RotRes As PromptResult = ActEdt.GetKeywords(RotKey)
                        If RotRes.Status <> PromptStatus.OK Then Exit Select
                        RegPutValue("C3DTools", regKey, "MthOpt", RotRes.StringResult)

                        ' select direction figures
                        Select Case RotRes.StringResult
                            Case "Figures"
                                Dim lstTyped As New List(Of TypedValue)
                                Dim rotatelst As String = _
                                "ARC," & _
                                "AECC_AUTO_CORRIDOR_FEATURE_LINE," & _
                                "AECC_CATCHMENT," & _
                                "AECC_FEATURE_LINE," & _
                                "AECC_SVFIGURE," & _
                                "LINE," & _
                                "MLINE," & _
                                "POLYLINE," & _
                                "LWPOLYLINE," & _
                                "SPLINE"
                                ActEdt.WriteMessage(vbLf & "DS> Select Direction Figures ...")
                                lstTyped.Add(New TypedValue(CInt(DxfCode.Start), rotatelst))
                                Dim optFil2 As New SelectionFilter(lstTyped.ToArray)
                                Dim rotCurveSet As PromptSelectionResult = ActEdt.GetSelection(optFil2)
                                If rotCurveSet.Status <> PromptStatus.OK Then Exit Select
                                ' The progress bar counts every selected label, including ones
                                ' skipped because they belong to another surface, so it always
                                ' reaches its full count.
                                ProgressInit(ActEdt, "Processing:", LblOidLst.Count)
                                For Each lblOid As ObjectId In LblOidLst
                                    Dim lbl As SurfaceElevationLabel = lblOid.GetObject(OpenMode.ForWrite)
                                    If lbl.FeatureId.Equals(SurfOid) Then
                                        Dim p3d As Point3d = To3D(lbl.Location)
                                        For Each crvOid As ObjectId In rotCurveSet.Value.GetObjectIds
                                            ' Selected objects that are not Curve instances are
                                            ' ignored, because the closest point and direction
                                            ' below need a curve.
                                            Dim crv As Curve = TryCast(crvOid.GetObject(OpenMode.ForRead), Curve)
                                            If crv Is Nothing Then Continue For
                                            Dim c As Point3d = crv.GetClosestPointTo(p3d, False)
                                            Dim d As Double = DistanceTo(c, p3d, False)
                                            ' Only a curve passing within 0.0001 of the label's
                                            ' location counts. The first such curve in selection
                                            ' order sets the angle. If none is that close, the
                                            ' label keeps its current rotation.
                                            If d < 0.0001 Then
                                                Dim a As Double = DirectionAtPoint(crv, c, 0.1)
                                                ' DirectionAtPoint's result is converted from
                                                ' azimuth to a math angle before being assigned as
                                                ' the label rotation.
                                                lbl.RotationAngle = GenMath.Azimuth2Math(a)
                                                Exit For
                                            End If
                                        Next
                                        ' The relative angle is entered in degrees, for example
                                        ' 90, and added in radians on top of whatever rotation the
                                        ' label now has. An entry of 0 leaves the rotation as it
                                        ' is.
                                        If Not ResAng.Value.Equals(0.0) Then
                                            With lbl
                                                .RotationAngle += ToRadians(ResAng.Value)
                                            End With
                                        End If
                                    End If
                                    ProgressBump(ActEdt)
                                Next
                                ProgressStop(ActEdt)
                            Case "Snap"
                                ProgressInit(ActEdt, "Processing:", LblOidLst.Count)
                                For Each lblOid As ObjectId In LblOidLst
                                    Dim lbl As SurfaceElevationLabel = lblOid.GetObject(OpenMode.ForWrite)
                                    If lbl.FeatureId.Equals(SurfOid) Then
                                        Dim p3d As Point3d = To3D(lbl.Location)
                                        Try
                                            ' A nearest-point snap at the label's location finds a
                                            ' point on the geometry under it. An endpoint snap
                                            ' from there finds that geometry's end, and the label
                                            ' is turned along the line from the first point to the
                                            ' second.
                                            Dim nea As Point3d = ActEdt.Snap("_NEA", p3d)
                                            Dim snp As Point3d = ActEdt.Snap("_END", nea)
                                            Dim ang As Double = AngleMath(nea, snp)
                                            lbl.RotationAngle = ang
                                        Catch ex As Exception

                                        End Try
                                        If Not ResAng.Value.Equals(0.0) Then
                                            With lbl
                                                .RotationAngle += ToRadians(ResAng.Value)
                                            End With
                                        End If
                                    End If
                                    ProgressBump(ActEdt)
                                Next
                                ProgressStop(ActEdt)
                            Case Else
                        End Select

                    ' The elevations of the selected labels on the chosen surface are reported,
                    ' and the minimum, maximum and average can be placed as MText built from a
                    ' stored template.
                    Case "Stats"   ' Report statistics ------------------------------------------

                        Dim OutTyp As New List(Of TypedValue)
                        ' The number format for the values follows the drawing's linear units
                        ' setting through FormatStr.
                        Dim EleUni As String = FormatStr(ActDbs.Lunits, False)
                        ' The template uses the tokens [Min], [Max] and [Avg]. \P is the MText
                        ' paragraph break, so the default template places each value on its own
                        ' line.
                        Dim StaTpl As String = RegGetValue("C3DTools", regKey, "StaTpl", "Min: [Min]\PMax: [Max]\PAvg: [Avg]")
                        ActEdt.WriteMessage(vbLf & "DS> Select Elevation Labels ...")
                        OutTyp.Add(New TypedValue(CInt(DxfCode.Start), "AECC_SURFACE_ELEVATION_LABEL"))
                        Dim OptFil As New SelectionFilter(OutTyp.ToArray)
                        Dim OptSet As PromptSelectionResult = ActEdt.GetSelection(OptFil)
                        If OptSet.Status <> PromptStatus.OK Then Exit Select

                        ' Gather elevations per surface
                        Dim EleLst As New List(Of Double)
                        For Each Oid As ObjectId In OptSet.Value.GetObjectIds
                            Dim Swp As SurfaceElevationLabel = trx.GetObject(Oid, OpenMode.ForRead)
                            If Swp.FeatureId = SurfOid Then
                                Dim spotPoint As Point2d = Swp.Location
                                ' As in Export, the elevation is sampled from the surface at the
                                ' label's location rather than read from the label's text.
                                Dim elev As Double = tinSurf.FindElevationAtXY(spotPoint.X, spotPoint.Y)
                                EleLst.Add(elev)
                            Else
                                ErrStr = "DS> One or more labels did not belong to the selected surface."
                            End If
                        Next

                        ' report information
                        EchoString(ActEdt, "DS> Minimum:" & Minimum(EleLst), True)
                        EchoString(ActEdt, "DS> Maximum:" & Maximum(EleLst), True)
                        EchoString(ActEdt, "DS> Average:" & Average(EleLst), True)
                        EchoString(ActEdt, "DS> Template:" & StaTpl, True)

                        ' Now get point location
                        Dim PntOpt As New PromptPointOptions(vbLf & "DS> Label Point:")
                        PntOpt.Keywords.Add("Template")
                        Dim PntRes As PromptPointResult = ActEdt.GetPoint(PntOpt)
                        ' Picking a point fills the template and places the MText at that point in
                        ' the active space.
                        If PntRes.Status = PromptStatus.OK Then

                            ' Create the mtext
                            ContainsReplace(StaTpl, "[Min]", Minimum(EleLst).ToString(EleUni))
                            ContainsReplace(StaTpl, "[Max]", Maximum(EleLst).ToString(EleUni))
                            ContainsReplace(StaTpl, "[Avg]", Average(EleLst).ToString(EleUni))
                            AddMtext(ActSpc, PntRes.Value, StaTpl)
                            Exit Select

                        ElseIf PntRes.Status = PromptStatus.Keyword Then

                            ' chose to change template
                            Select Case PntRes.StringResult

                                ' Choosing Template only stores a new template for later runs. No
                                ' MText is placed in this run.
                                Case "Template"
                                    Dim OptTpl As New PromptStringOptions(vbCrLf & "DS> Template:")
                                    OptTpl.DefaultValue = StaTpl
                                    Dim ResTpl As PromptResult = ActEdt.GetString(OptTpl)
                                    If ResTpl.Status = PromptStatus.OK Then
                                        StaTpl = ResTpl.StringResult
                                        RegPutValue("C3DTools", regKey, "StaTpl", StaTpl)
                                    End If

                            End Select

                        End If

                    Case Else

                End Select

            End If

            ' The commit runs whichever branch was taken, or none. Labels, erasures, rotations and
            ' layer freezes made before a cancelled prompt are therefore kept.
            trx.Commit()

        End Using

        ' The warning is echoed after the transaction is disposed. It is shown at most once even
        ' when several labels from other surfaces were skipped.
        If ErrStr.Length > 0 Then EchoString(ActEdt, ErrStr, True)
        ' DrawClear is called last, after the DrawRectangle call made at the start of the command.
        DrawClear(ActEdt)

    End Sub

#End Region

#End Region

End Module
