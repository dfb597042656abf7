' Runs one interactive surface-elevation-label command on a Civil 3D TIN or grid surface that the
' user picks. After the pick, a keyword chooses one action: place labels along an alignment or on
' selected objects, convert point-like entities, copy labels from other surfaces, export or import
' coordinates, label the highest or lowest vertices, rotate labels, or report elevation
' statistics. Every action runs inside one transaction that is opened once the surface is chosen
' and committed at the end. Last-used choices are read from and written back to GenRegistry under
' one tool and command key, so each prompt defaults to the previous answer.
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Partial Public Module SurCmdUtils

    '=========================================================================================================
#Region "Labels"
    '---------------------------------------------------------------------------------------------------------
    Public Sub ElevLabels()
        ' Set from the active document once a surface is picked, and used later to reach the layer
        ' table when original layers are frozen.
        Dim AcDbs As Database
        ' Holds a single message shown after the transaction commits. Later assignments overwrite
        ' earlier ones, so only the last one set is echoed, and an empty string means nothing is
        ' shown.
        Dim PMsg As String
        '
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        '
        Const PmtSld As String = vbLf & "DS> Select Surface: "
        ' Tool and command names that form the GenRegistry key for every remembered prompt value.
        ' The value names used under this key are PriOpt, AddOpt, StaInt, OfsLst, AddInc, DupFrz,
        ' MthOpt and StaTpl.
        Const CtkNam As String = "C3DTools"
        Dim CmdNam As String = "SurElvLab"
        '
        Dim POpt As PromptEntityOptions
        ' The surface ObjectId taken from this result is the target of every label created or
        ' checked below.
        Dim PStat As PromptEntityResult
        '
        POpt = New PromptEntityOptions(PmtSld)
        POpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' The True argument asks for an exact type match. Only TIN and grid surfaces pass the
        ' selection, which matters because the High/Low branch checks for just these two types.
        POpt.AddAllowedClass(GetType(TinSurface), True)
        POpt.AddAllowedClass(GetType(GridSurface), True)
        ' On cancel or any status other than OK, the whole body is skipped, no transaction is
        ' opened, and no rectangle is drawn.
        PStat = SupExtEditor.ActEdt.GetEntity(POpt)
        '
        PMsg = ""
        '
        If (PStat.Status = PromptStatus.OK) Then
            Dim OpnOpt As PromptKeywordOptions
            Dim OpnRes As PromptResult
            ' One-element DXF filter array that only the Convert branch fills, with the entity
            ' start names it accepts.
            Dim TypVal(0) As TypedValue
            Dim FteOid As ObjectId
            '
            FteOid = PStat.ObjectId
            ' The transaction below runs against the database of the document active at this
            ' moment.
            AcDbs = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            '
            Using AcTrn As Transaction = AcDbs.TransactionManager.StartTransaction
                Dim CgSrf As Autodesk.Civil.DatabaseServices.Surface
                Dim ExtSrf As Extents3d
                '
                CgSrf = AcTrn.GetObject(FteOid, OpenMode.ForRead)
                ' The surface extents give the corners of a temporary rectangle, drawn with color
                ' index 4, that marks the chosen surface while the user answers prompts. DrawClear
                ' removes it after the transaction ends.
                ExtSrf = CgSrf.GeometricExtents
                '
                SupExtEditor.DrawRectangle(SupExtEditor.ActEdt, ExtSrf.MinPoint, ExtSrf.MaxPoint, 4)
                '
                OpnOpt = New PromptKeywordOptions(vbCrLf & "DS> Option ")
                OpnOpt.Keywords.Add("Add")
                OpnOpt.Keywords.Add("Bounds")
                OpnOpt.Keywords.Add("Convert")
                OpnOpt.Keywords.Add("Duplicate")
                OpnOpt.Keywords.Add("Export")
                OpnOpt.Keywords.Add("High")
                OpnOpt.Keywords.Add("Import")
                OpnOpt.Keywords.Add("Low")
                OpnOpt.Keywords.Add("Rotate")
                OpnOpt.Keywords.Add("Stats")
                ' The default keyword is the last primary option saved, or "Add" when nothing is
                ' stored yet. The "Bounds" keyword is offered, but no Case below handles it.
                OpnOpt.Keywords.Default = GenRegistry.RegGetValue(CtkNam, CmdNam, "PriOpt", "Add")
                '
                OpnRes = SupExtEditor.ActEdt.GetKeywords(OpnOpt)
                '
                If OpnRes.Status = PromptStatus.OK Then
                    ' The choice is saved before it is dispatched, so even a branch that is
                    ' cancelled later becomes the next default.
                    GenRegistry.RegPutValue(CtkNam, CmdNam, "PriOpt", OpnRes.StringResult)
                    ' Each Case handles one primary keyword and ends inside the shared
                    ' transaction. A keyword with no matching Case falls through to the commit.
                    Select Case OpnRes.StringResult
                        Case "Add"
                            Dim AddOpt As PromptKeywordOptions
                            Dim AddRes As PromptResult
                            '
                            AddOpt = New PromptKeywordOptions(vbLf & "DS> Option:")
                            AddOpt.Keywords.Add("Alignment")
                            AddOpt.Keywords.Add("Objects")
                            ' With AllowNone, pressing Enter returns the default keyword taken
                            ' from the registry rather than cancelling.
                            AddOpt.AllowNone = True
                            AddOpt.Keywords.Default = GenRegistry.RegGetValue(CtkNam, CmdNam, "AddOpt", "Objects")
                            '
                            AddRes = SupExtEditor.ActEdt.GetKeywords(AddOpt)
                            '
                            If AddRes.Status = PromptStatus.OK Then
                                ' The sub-option is saved before dispatch, in the same way as the
                                ' primary option.
                                GenRegistry.RegPutValue(CtkNam, CmdNam, "AddOpt", AddRes.StringResult)
                                Select Case AddRes.StringResult
                                    Case "Alignment"
                                        ' Alignment mode places labels on a grid of stations and
                                        ' offsets along a chosen alignment.
                                        Dim AliInf As Alignments.AlignInfo
                                        Dim SalOpt As PromptDoubleOptions
                                        Dim SalRes As PromptDoubleResult
                                        Dim SalOp2 As PromptDoubleOptions
                                        Dim SalRe2 As PromptDoubleResult
                                        Dim SalOp3 As PromptDoubleOptions
                                        Dim SalRe3 As PromptDoubleResult
                                        Dim OfsOpt As PromptStringOptions
                                        Dim OfsRes As PromptResult
                                        Dim OfsLst As List(Of String)
                                        Dim TrgSta As Double
                                        Dim OffVal As String
                                        Dim TxtOid As ObjectId
                                        Dim Loc2D As Point2d
                                        Dim SngLst As List(Of Point3d)
                                        '
                                        AliInf = Alignments.SelectAlignment
                                        If AliInf.HorOid.IsValid() Then
                                            Dim Ang1 As Double
                                            Dim X1 As Double
                                            Dim Y1 As Double
                                            Dim X2 As Double
                                            Dim Y2 As Double
                                            '
                                            SalOpt = New PromptDoubleOptions(vbCrLf & "DS> Begin Station:")
                                            ' The station prompts default to the alignment's own
                                            ' begin and end stations.
                                            SalOpt.DefaultValue = AliInf.BegSta
                                            '
                                            SalRes = SupExtEditor.ActEdt.GetDouble(SalOpt)
                                            If (SalRes.Status = PromptStatus.OK) Then
                                                SalOp2 = New PromptDoubleOptions(vbCrLf & "DS> Ending Station:")
                                                SalOp2.DefaultValue = AliInf.EndSta
                                                '
                                                SalRe2 = SupExtEditor.ActEdt.GetDouble(SalOp2)
                                                If (SalRe2.Status = PromptStatus.OK) Then
                                                    SalOp3 = New PromptDoubleOptions(vbCrLf & "DS> Station Interval:")
                                                    ' The interval defaults to the last value saved, or
                                                    ' 25.0. AllowZero False blocks a zero step, which
                                                    ' would keep the station loop below from advancing.
                                                    SalOp3.DefaultValue = CDbl(GenRegistry.RegGetValue(CtkNam, CmdNam, "StaInt", 25.0))
                                                    SalOp3.AllowZero = False
                                                    '
                                                    SalRe3 = SupExtEditor.ActEdt.GetDouble(SalOp3)
                                                    If (SalRe3.Status = PromptStatus.OK) Then
                                                        OfsOpt = New PromptStringOptions(vbCrLf & "DS> Offsets (Comma Separated):")
                                                        ' Offsets are typed as one comma-separated string.
                                                        ' The default "-10.0,0.0,10.0" places three labels
                                                        ' at each station: left, on the alignment, and
                                                        ' right.
                                                        OfsOpt.DefaultValue() = CStr(GenRegistry.RegGetValue(CtkNam, CmdNam, "OfsLst", "-10.0,0.0,10.0"))
                                                        '
                                                        OfsRes = SupExtEditor.ActEdt.GetString(OfsOpt)
                                                        If (OfsRes.Status = PromptStatus.OK) Then
                                                            SngLst = New List(Of Point3d)
                                                            '
                                                            GenRegistry.RegPutValue(CtkNam, CmdNam, "StaInt", SalRe3.Value)
                                                            GenRegistry.RegPutValue(CtkNam, CmdNam, "OfsLst", OfsRes.StringResult)
                                                            '
                                                            OfsLst = New List(Of String)(OfsRes.StringResult.Split(CChar(",")))
                                                            '
                                                            For TrgSta = SalRes.Value To SalRe2.Value Step SalRe3.Value
                                                                ' Each station's angle is reset, so that a failed
                                                                ' lookup leaves 0.0 instead of the previous
                                                                ' station's angle.
                                                                Ang1 = 0.0
                                                                ' Points one unit to each side of the station are
                                                                ' located with offsets -1 and +1. The angle between
                                                                ' them, from SupExtMath.AngleMath, becomes the
                                                                ' rotation of every label at this station. If either
                                                                ' lookup fails, the rotation stays 0.0.
                                                                If Alignments.PointLocation(AliInf.HorOid, TrgSta, -1.0, X2, Y2) Then
                                                                    If Alignments.PointLocation(AliInf.HorOid, TrgSta, +1.0, X1, Y1) Then
                                                                        Ang1 = SupExtMath.AngleMath(Y2, X2, Y1, X1)
                                                                    End If
                                                                End If
                                                                '
                                                                For Each OffVal In OfsLst
                                                                    ' PointLocation returns its two coordinates through
                                                                    ' the last two arguments, passed here as Y2 then X2.
                                                                    ' The point built next reads them as X2, Y2.
                                                                    If Alignments.PointLocation(AliInf.HorOid, TrgSta, GenStrings.ToDouble(OffVal), Y2, X2) Then
                                                                        Loc2D = New Point2d(X2, Y2)
                                                                        ' Create attaches the new label to the selected
                                                                        ' surface at the 2D point. The returned id is opened
                                                                        ' for write at once so that the station angle can be
                                                                        ' set.
                                                                        TxtOid = SurfaceElevationLabel.Create(FteOid, Loc2D)
                                                                        With CType(TxtOid.GetObject(OpenMode.ForWrite), SurfaceElevationLabel)
                                                                            .RotationAngle = Ang1
                                                                        End With
                                                                    End If
                                                                Next OffVal
                                                            Next TrgSta
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    ' Objects mode labels points taken from any selected entities,
                                    ' either their vertices or points at a fixed spacing along
                                    ' them.
                                    Case "Objects"
                                        '====================================================================================================================
                                        Dim SelRes As PromptSelectionResult
                                        Dim DisOpt As PromptDistanceOptions
                                        Dim DisRes As PromptDoubleResult
                                        Dim IncTrg As Double
                                        Dim SalLst As ObjectIdCollection
                                        Dim NodLst As List(Of Point3d)
                                        Dim ObjOid As ObjectId
                                        Dim AcEnt As Autodesk.AutoCAD.DatabaseServices.Entity
                                        Dim SubLst As List(Of Point3d)
                                        Dim SubEnt As Point3d
                                        '
                                        SelRes = SupExtEditor.ActEdt.GetSelection
                                        If (SelRes.Status = PromptStatus.OK) Then
                                            ' With AllowZero True, an increment of 0.0 is allowed
                                            ' and means vertices only, as the prompt says.
                                            ' AllowNegative False rules out negative spacing.
                                            DisOpt = New PromptDistanceOptions(vbCrLf & "DS> Increment Distance (0.0 for Vertices)")
                                            DisOpt.AllowZero = True
                                            DisOpt.AllowNegative = False
                                            DisOpt.AllowNone = True
                                            ' The increment defaults to the last saved value, or
                                            ' 0.0.
                                            DisOpt.DefaultValue = CDbl(GenRegistry.RegGetValue(CtkNam, CmdNam, "AddInc", 0.0))
                                            '
                                            DisRes = SupExtEditor.ActEdt.GetDistance(DisOpt)
                                            If (DisRes.Status = PromptStatus.OK) Then
                                                '
                                                NodLst = New List(Of Point3d)
                                                ' The increment is saved before any labels are made,
                                                ' so the next run offers it as the default.
                                                IncTrg = CDbl(DisRes.Value)
                                                '
                                                GenRegistry.RegPutValue(CtkNam, CmdNam, "AddInc", IncTrg)
                                                '
                                                SalLst = New ObjectIdCollection(SelRes.Value.GetObjectIds())
                                                ' Points from all selected objects are pooled into a
                                                ' single list before any label is created.
                                                For Each ObjOid In SalLst
                                                    AcEnt = ObjOid.GetObject(OpenMode.ForRead)
                                                    ' SupExtEntity.Points produces the candidate points
                                                    ' for one entity, using the increment chosen above.
                                                    SubLst = SupExtEntity.Points(AcEnt, IncTrg)
                                                    NodLst.AddRange(SubLst.ToArray())
                                                Next ObjOid
                                                '
                                                SupExtPoint3d.PurgeDups(NodLst, False)
                                                '
                                                For Each SubEnt In NodLst
                                                    ' Only X and Y of each point are used. The label
                                                    ' takes its elevation from the surface, not from the
                                                    ' object's Z.
                                                    SurfaceElevationLabel.Create(FteOid, SupExtPoint3d.To2D(SubEnt))
                                                Next SubEnt
                                            End If
                                        End If
                                        '====================================================================================================================
                                End Select
                            End If
                            '
                        Case "Convert"
                            ' Convert replaces point-like entities with elevation labels placed at
                            ' their insertion or position point.
                            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Nodal Objects ...")
                            ' Comma-separated DXF names limit the selection to COGO points, block
                            ' references, MText, points and single-line text.
                            TypVal(0) = New TypedValue(DxfCode.Start, "AECC_COGO_POINT,INSERT,MTEXT,POINT,TEXT")
                            '
                            Dim SelFlt As SelectionFilter
                            Dim SelStt As PromptSelectionResult
                            Dim DelVal As Boolean
                            Dim ObjLst As ObjectIdCollection
                            Dim ObjOid As ObjectId
                            Dim LocPnt As Point2d
                            Dim CgEnt As Autodesk.AutoCAD.DatabaseServices.Entity
                            Dim TxtOid As ObjectId
                            '
                            SelFlt = New SelectionFilter(TypVal)
                            SelStt = SupExtEditor.ActEdt.GetSelection(SelFlt)
                            '
                            If (SelStt.Status = PromptStatus.OK) Then
                                ObjLst = New ObjectIdCollection(SelStt.Value.GetObjectIds())
                                ' DELOBJ is read once for the whole loop. Any non-zero value means
                                ' each converted source entity is erased after its label is
                                ' created, and zero keeps the sources.
                                DelVal = IIf(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DELOBJ") = 0, False, True)
                                '
                                For Each ObjOid In ObjLst
                                    ' The origin acts as a "no location found" marker for each
                                    ' entity, and it is reset on every pass.
                                    LocPnt = Point2d.Origin
                                    '
                                    CgEnt = AcTrn.GetObject(ObjOid, OpenMode.ForWrite)
                                    '
                                    If TypeOf (CgEnt) Is BlockReference Then
                                        Dim BrObj As BlockReference
                                        '
                                        BrObj = CType(CgEnt, BlockReference)
                                        LocPnt = SupExtPoint3d.To2D(BrObj.Position)
                                    ElseIf TypeOf (CgEnt) Is MText Then
                                        Dim MgObj As MText
                                        '
                                        MgObj = CType(CgEnt, MText)
                                        LocPnt = SupExtPoint3d.To2D(MgObj.Location)
                                    ElseIf TypeOf (CgEnt) Is DBPoint Then
                                        Dim DpObj As DBPoint
                                        '
                                        DpObj = CType(CgEnt, DBPoint)
                                        LocPnt = SupExtPoint3d.To2D(DpObj.Position)
                                        '
                                    ElseIf TypeOf (CgEnt) Is DBText Then
                                        Dim DtObj As DBText
                                        '
                                        DtObj = CType(CgEnt, DBText)
                                        LocPnt = SupExtPoint3d.To2D(DtObj.Position)
                                        '
                                    ElseIf TypeOf (CgEnt) Is CogoPoint Then
                                        Dim CgPnt As CogoPoint
                                        '
                                        CgPnt = CType(AcTrn.GetObject(ObjOid, OpenMode.ForWrite), CogoPoint)
                                        ' A COGO point's easting and northing map to X and Y.
                                        LocPnt = New Point2d(CgPnt.Easting, CgPnt.Northing)
                                    End If
                                    '
                                    If LocPnt <> Point2d.Origin Then
                                        TxtOid = SurfaceElevationLabel.Create(FteOid, LocPnt)
                                        If DelVal Then
                                            CgEnt.Erase()
                                        End If
                                    End If
                                Next ObjOid
                            End If
                        ' Duplicate re-creates labels that belong to other surfaces as new labels
                        ' on the selected surface. The source labels are kept, and their layers
                        ' can optionally be frozen.
                        Case "Duplicate"
                            Dim FilSet(0) As TypedValue
                            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Spot Elevations ...")
                            ' Only surface elevation labels can be selected here.
                            FilSet(0) = New TypedValue(DxfCode.Start, "AECC_SURFACE_ELEVATION_LABEL")
                            '
                            Dim SelFlt As SelectionFilter
                            Dim SelStt As PromptSelectionResult
                            Dim OplOpt As PromptKeywordOptions
                            Dim OplRes As PromptResult
                            '
                            SelFlt = New SelectionFilter(FilSet)
                            SelStt = SupExtEditor.ActEdt.GetSelection(SelFlt)
                            '
                            If (SelStt.Status = PromptStatus.OK) Then
                                OplOpt = New PromptKeywordOptions(vbLf & "DS> Freeze Original Layers:")
                                OplOpt.Keywords.Add("Yes")
                                OplOpt.Keywords.Add("No")
                                ' Pressing Enter takes the saved Yes/No choice, which defaults to
                                ' "Yes".
                                OplOpt.AllowNone = True
                                OplOpt.Keywords.Default = GenRegistry.RegGetValue(CtkNam, CmdNam, "DupFrz", "Yes")
                                '
                                OplRes = SupExtEditor.ActEdt.GetKeywords(OplOpt)
                                If OplRes.Status = PromptStatus.OK Then
                                    Dim AcLst As List(Of ObjectId)
                                    Dim CgLbl As SurfaceElevationLabel
                                    '
                                    AcLst = New List(Of ObjectId)
                                    GenRegistry.RegPutValue(CtkNam, CmdNam, "DupFrz", OplRes.StringResult)
                                    '
                                    For Each ElvOid As ObjectId In SelStt.Value.GetObjectIds()
                                        Dim NewOid As ObjectId
                                        Dim NewLbl As SurfaceElevationLabel
                                        '
                                        CgLbl = CType(ElvOid.GetObject(OpenMode.ForRead), SurfaceElevationLabel)
                                        ' A label already attached to the selected surface is not
                                        ' copied. It only contributes its layer to the freeze
                                        ' list.
                                        If Not CgLbl.FeatureId.Equals(FteOid) Then
                                            ' The copy is created at the same location on the
                                            ' target surface. The block below then carries over
                                            ' its style, anchor marker, leader, mask, rotation,
                                            ' label location and pin state.
                                            NewOid = SurfaceElevationLabel.Create(FteOid, CgLbl.Location)
                                            NewLbl = CType(NewOid.GetObject(OpenMode.ForWrite), SurfaceElevationLabel)
                                            '
                                            With CgLbl
                                                NewLbl.StyleId = .StyleId
                                                NewLbl.AnchorMarkerStyleId = .AnchorMarkerStyleId
                                                NewLbl.AnchorMarkerRotationAngle = .AnchorMarkerRotationAngle
                                                NewLbl.LeaderAttachment = .LeaderAttachment
                                                NewLbl.LeaderTailVisibility = .LeaderTailVisibility
                                                NewLbl.LeaderVisibility = .LeaderVisibility
                                                '
                                                NewLbl.Mask = .Mask
                                                NewLbl.RotationAngle = .RotationAngle
                                                NewLbl.LabelLocation = .LabelLocation
                                                NewLbl.Pinned = .Pinned
                                                ' The copy goes on the current layer rather than the
                                                ' source label's layer, so freezing the source
                                                ' layers below does not hide the copies.
                                                NewLbl.LayerId() = SupExtDatabase.ActDbs.Clayer
                                            End With
                                        End If
                                        ' CheckAdd is given the list and the source layer id, to
                                        ' build the layer list frozen below.
                                        SupExtObjectId.CheckAdd(AcLst, CgLbl.LayerId)
                                    Next ElvOid
                                    '
                                    If OplRes.StringResult = "Yes" Then
                                        Dim LyrTbl As LayerTable
                                        LyrTbl = CType(AcDbs.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
                                        '
                                        For Each LyrOid As ObjectId In AcLst
                                            Dim LyrRec As LayerTableRecord
                                            '
                                            LyrRec = CType(LyrOid.GetObject(OpenMode.ForWrite), LayerTableRecord)
                                            ' Each collected source layer is frozen in turn.
                                            LyrRec.IsFrozen() = True
                                        Next LyrOid
                                    End If
                                End If
                            End If
                            '
                        Case "Export"
                            ' Export writes the selected labels' coordinates and the surface
                            ' elevation at each one to a text file. The file extension chooses the
                            ' layout.
                            Dim Extens As String
                            Dim OutFil As String
                            Dim SpsOid As ObjectId
                            Dim SpsLbl As SurfaceElevationLabel
                            Dim AttOid As ObjectId
                            Dim ElvNew As Double
                            Dim LnsPts As Point2d
                            Dim PntOid As Long
                            Dim PntDsc As String
                            Dim SkpFlt As SelectionFilter
                            Dim SkpStt As PromptSelectionResult
                            Dim SpsLst As ObjectIdCollection
                            '
                            Dim FilTyp(0) As TypedValue
                            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Spot Elevations ...")
                            FilTyp(0) = New TypedValue(DxfCode.Start, "AECC_SURFACE_ELEVATION_LABEL")
                            SkpFlt = New SelectionFilter(FilTyp)
                            SkpStt = SupExtEditor.ActEdt.GetSelection(SkpFlt)
                            If (SkpStt.Status = PromptStatus.OK) Then
                                ' The selected ids are captured before the file dialog opens, so
                                ' the selection stays fixed while the user picks a file.
                                SpsLst = New ObjectIdCollection(SkpStt.Value.GetObjectIds())
                                Using AcSdg As New System.Windows.Forms.SaveFileDialog
                                    With AcSdg
                                        ' The first filter shows both formats together. Then come
                                        ' AUF only and CSV only. The file name defaults to the
                                        ' drawing path with a .csv extension.
                                        .Filter = "All Supported Formats|*.auf;*.csv|" & _
                                            "Autodesk Uploadable File (*.auf)|*.auf|" & _
                                            "Comma Separated Values File (*.csv)|*.csv"
                                        .Title = "Specify Output File"
                                        .DefaultExt = "csv"
                                        .FileName = System.IO.Path.ChangeExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt), ".csv")
                                    End With
                                    If AcSdg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                                        OutFil = AcSdg.FileName
                                        ' The extension is reduced to upper case without its dot,
                                        ' for example ".csv" to "CSV", and matched against the
                                        ' cases below. Any other extension writes no lines, but
                                        ' the file is still created or emptied.
                                        Extens = System.IO.Path.GetExtension(OutFil).Replace(".", "").ToUpper()
                                        '
                                        Using RwtFil As New System.IO.StreamWriter(OutFil, False, System.Text.Encoding.Default)
                                            For Each SpsOid In SpsLst
                                                SpsLbl = CType(AcTrn.GetObject(SpsOid, OpenMode.ForRead), SurfaceElevationLabel)
                                                AttOid = SpsLbl.FeatureId
                                                ' Labels on another surface are skipped, and the
                                                ' mismatch message is set for display after commit.
                                                If AttOid = FteOid Then
                                                    LnsPts = SpsLbl.Location
                                                    ' The elevation written is sampled from the surface
                                                    ' at the label location, not read from the label's
                                                    ' displayed text.
                                                    ElvNew = CgSrf.FindElevationAtXY(LnsPts.X, LnsPts.Y)
                                                    Select Case Extens
                                                        Case "AUF"
                                                            ' An AUF line holds the label handle as its id, then
                                                            ' Y, X, elevation, and a description built from the
                                                            ' surface name and description.
                                                            PntOid = SpsOid.Handle.Value
                                                            ' Commas are removed from the name and description
                                                            ' because the line itself is comma-delimited. For
                                                            ' example, name "EG, Final" and description "Base"
                                                            ' give "EG Final - Base".
                                                            PntDsc = CgSrf.Name.Replace(",", "") & " - " & CgSrf.Description.Replace(",", "")
                                                            RwtFil.WriteLine("{0},{1},{2},{3},{4}", PntOid, LnsPts.Y, LnsPts.X, ElvNew, PntDsc)
                                                        Case "CSV"
                                                            ' A CSV line is X, Y, elevation with no header row.
                                                            RwtFil.WriteLine("{0},{1},{2}", LnsPts.X, LnsPts.Y, ElvNew)
                                                    End Select
                                                Else
                                                    PMsg = "DS> One or more labels did not belong to the selected surface."
                                                End If
                                            Next SpsOid
                                            RwtFil.Close()
                                        End Using
                                    End If
                                End Using
                            End If
                            '
                            '==========================================================================================================================
                        Case "High", "Low"
                            '
                            Const WrkSig As Double = 0.00000001
                            Dim ZElLst As List(Of Point3d)
                            Dim SrfInf As GeneralSurfaceProperties
                            Dim HghVal As Double
                            Dim TinSrf As Autodesk.Civil.DatabaseServices.TinSurface
                            Dim TinVtx As TinSurfaceVertex
                            Dim GrdSrf As GridSurface
                            Dim GrdCel As GridSurfaceCell
                            Dim VtxPt1 As Point3d
                            Dim VtxPt2 As Point3d
                            Dim VtxPt3 As Point3d
                            Dim VtxPt4 As Point3d
                            Dim SubPnt As Point3d
                            '
                            ZElLst = New List(Of Point3d)
                            SrfInf = CgSrf.GetGeneralProperties
                            ' The target elevation is the surface maximum for "High" and the
                            ' minimum for "Low", both taken from the surface's general properties.
                            HghVal = CDbl(IIf(OpnRes.StringResult = "High", SrfInf.MaximumElevation, SrfInf.MinimumElevation))
                            '
                            If (TypeOf (CgSrf) Is TinSurface) Then
                                TinSrf = CType(CgSrf, TinSurface)
                                '
                                For Each TinVtx In TinSrf.Vertices
                                    With TinVtx.Location
                                        If GenDouble.FuzzEqual(.Z, HghVal, WrkSig) Then
                                            ZElLst.Add(TinVtx.Location)
                                        End If
                                    End With
                                Next TinVtx

                            ElseIf (TypeOf (CgSrf) Is GridSurface) Then
                                GrdSrf = CType(CgSrf, GridSurface)
                                '
                                For Each GrdCel In GrdSrf.Cells
                                    ' Invalid cells are skipped, so their corner vertices are not
                                    ' tested through that cell.
                                    If GrdCel.IsValid Then
                                        VtxPt1 = GrdCel.BottomLeftVertex.Location
                                        VtxPt2 = GrdCel.TopLeftVertex.Location
                                        VtxPt3 = GrdCel.TopRightVertex.Location
                                        VtxPt4 = GrdCel.BottomRightVertex.Location
                                        '
                                        If GenDouble.FuzzEqual(VtxPt1.Z, HghVal, WrkSig) Then ZElLst.Add(VtxPt1)
                                        If GenDouble.FuzzEqual(VtxPt2.Z, HghVal, WrkSig) Then ZElLst.Add(VtxPt2)
                                        If GenDouble.FuzzEqual(VtxPt3.Z, HghVal, WrkSig) Then ZElLst.Add(VtxPt3)
                                        If GenDouble.FuzzEqual(VtxPt4.Z, HghVal, WrkSig) Then ZElLst.Add(VtxPt4)
                                        '
                                    End If
                                Next GrdCel
                            End If
                            '
                            SupExtPoint3d.PurgeDups(ZElLst, False)
                            '
                            For Each SubPnt In ZElLst
                                ' Labels are created at the 2D position of each extreme vertex.
                                ' The label reads its elevation from the surface.
                                SurfaceElevationLabel.Create(FteOid, SupExtPoint3d.To2D(SubPnt))
                            Next SubPnt
                            '
                            '==========================================================================================================================
                        Case "Import"
                            '
                            Dim FilNam As String
                            Dim FilRdr As System.IO.StreamReader
                            Dim NxtLin As String
                            Dim InpLin As List(Of String)
                            Dim AcEle As Double
                            Dim NewOid As ObjectId
                            Dim AsOgds As Point2d
                            Dim LocNrt As Double
                            Dim LocEst As Double
                            '
                            Using AcLbr As New System.Windows.Forms.OpenFileDialog
                                With AcLbr
                                    ' FilterIndex is 1-based and decides both the separator and
                                    ' the axis order. Filter 1 is X,Y,Z with commas, 2 is X Y Z
                                    ' with spaces, 3 is Y,X,Z with commas and 4 is Y X Z with
                                    ' spaces. All four accept the same extensions.
                                    .Filter = "Ascii X,Y,Z File|*.asc;*.csv;*.txt|" & _
                                        "Ascii X Y Z File|*.asc;*.csv;*.txt|" & _
                                        "Ascii Y,X,Z File|*.asc;*.csv;*.txt|" & _
                                        "Ascii Y X Z File|*.asc;*.csv;*.txt"
                                End With
                                '
                                If AcLbr.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                                    FilNam = AcLbr.FileName
                                    FilRdr = New System.IO.StreamReader(FilNam, System.Text.Encoding.Default)
                                    '
                                    Using FilRdr
                                        ' Peek returns -1 at the end of the stream, so the loop
                                        ' reads every line, including blank ones, which are then
                                        ' rejected by the field check.
                                        While FilRdr.Peek() >= 0
                                            NxtLin = FilRdr.ReadLine()
                                            InpLin = New List(Of String)
                                            Select Case AcLbr.FilterIndex
                                                Case 1, 3
                                                    InpLin.AddRange(NxtLin.Split(CChar(",")))
                                                Case 2, 4
                                                    ' Space-separated formats first turn tabs into
                                                    ' spaces and pass the text through
                                                    ' GenStrings.StripDouble before splitting on single
                                                    ' spaces.
                                                    NxtLin = GenStrings.StripDouble(NxtLin.Replace(vbTab, " "))
                                                    InpLin.AddRange(NxtLin.Split(" "c))
                                            End Select
                                            '
                                            If InpLin.Count = 3 AndAlso IsNumeric(InpLin(0)) AndAlso IsNumeric(InpLin(1)) AndAlso IsNumeric(InpLin(2)) Then
                                                Select Case AcLbr.FilterIndex
                                                    ' For example, the line "1000.5,2000.25,55.1" with
                                                    ' filter 1 gives easting 1000.5 and northing
                                                    ' 2000.25. With filter 3 the same line gives easting
                                                    ' 2000.25 and northing 1000.5.
                                                    Case 1, 2
                                                        LocNrt = CDbl(InpLin(1))
                                                        LocEst = CDbl(InpLin(0))
                                                    Case 3, 4
                                                        LocNrt = CDbl(InpLin(0))
                                                        LocEst = CDbl(InpLin(1))
                                                End Select
                                                AcEle = CDbl(InpLin(2))
                                                ' The point is built as X then Y, which is easting
                                                ' then northing, whatever the file's column order.
                                                AsOgds = New Point2d(LocEst, LocNrt)
                                                ' The label is tied to the selected surface, so its
                                                ' elevation comes from the surface rather than from
                                                ' the file's third field.
                                                NewOid = SurfaceElevationLabel.Create(FteOid, AsOgds)
                                            End If
                                        End While
                                        FilRdr.Close()
                                    End Using
                                End If
                            End Using
                            '
                            '==========================================================================================================================
                        Case "Rotate"
                            '
                            Dim FilLst(0) As TypedValue
                            Dim RotFlt As SelectionFilter
                            Dim RotStt As PromptSelectionResult
                            Dim ReqOpt As PromptDoubleOptions
                            Dim ReqRes As PromptDoubleResult
                            Dim RotLst As List(Of ObjectId)
                            '
                            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Spot Elevations ...")
                            FilLst(0) = New TypedValue(DxfCode.Start, "AECC_SURFACE_ELEVATION_LABEL")
                            RotFlt = New SelectionFilter(FilLst)
                            RotStt = SupExtEditor.ActEdt.GetSelection(RotFlt)
                            '
                            If (RotStt.Status = PromptStatus.OK) Then
                                ' Label ids are copied into a list so their count can size the
                                ' progress meter.
                                RotLst = New List(Of ObjectId)(RotStt.Value.GetObjectIds)
                                ReqOpt = New PromptDoubleOptions(vbCrLf & "DS> Relative Rotation Angle:")
                                ' The relative angle is entered in degrees and defaults to 0. It
                                ' is converted to radians before being added to each label's
                                ' rotation.
                                ReqOpt.DefaultValue = 0.0
                                ReqRes = SupExtEditor.ActEdt.GetDouble(ReqOpt)
                                '
                                If (ReqRes.Status = PromptStatus.OK) Then
                                    Dim RepOpt As PromptKeywordOptions
                                    Dim RepRes As PromptResult
                                    '
                                    RepOpt = New PromptKeywordOptions(vbCrLf & "DS> Rotate Option:")
                                    RepOpt.Keywords.Add("Figures")
                                    RepOpt.Keywords.Add("Snap")
                                    RepOpt.AllowNone = True
                                    ' "Figures" aligns labels to selected curves, and "Snap" uses
                                    ' object snaps at each label. The saved choice is the default,
                                    ' and "Figures" is used when nothing is saved.
                                    RepOpt.Keywords.Default = GenRegistry.RegGetValue(CtkNam, CmdNam, "MthOpt", "Figures")
                                    RepRes = SupExtEditor.ActEdt.GetKeywords(RepOpt)
                                    If RepRes.Status = PromptStatus.OK Then
                                        '
                                        GenRegistry.RegPutValue(CtkNam, CmdNam, "MthOpt", RepRes.StringResult)
                                        Select Case RepRes.StringResult()
                                            Case "Figures"
                                                '
                                                Dim FigOpt As PromptSelectionResult
                                                Dim FilSet As List(Of TypedValue)
                                                '
                                                FilSet = New List(Of TypedValue)
                                                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Direction Figures ...")
                                                ' A figure is used only if it is a Curve, because it
                                                ' is cast to Curve below to find direction.
                                                FilSet.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
                                                FigOpt = SupExtEditor.ActEdt.GetSelection(New SelectionFilter(FilSet.ToArray()))
                                                ' If the figure selection is cancelled, no label is
                                                ' rotated, not even by the relative angle.
                                                If (FigOpt.Status = PromptStatus.OK) Then
                                                    Dim CgLbl As SurfaceElevationLabel
                                                    '
                                                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", RotLst.Count)
                                                    '
                                                    For Each RotOid As ObjectId In RotLst
                                                        '
                                                        CgLbl = CType(RotOid.GetObject(OpenMode.ForWrite), SurfaceElevationLabel)
                                                        ' Only labels attached to the selected surface are
                                                        ' rotated. The others are passed over, but the
                                                        ' progress meter still advances for them.
                                                        If CgLbl.FeatureId.Equals(FteOid) Then
                                                            Dim RotPn3 As Point3d
                                                            Dim CurPn3 As Point3d
                                                            Dim AthLbl As Double

                                                            ' The label location is lifted to 3D so it can be
                                                            ' compared with the closest points on the curves.
                                                            RotPn3 = SupExtPoint2d.To3D(CgLbl.Location)
                                                            '
                                                            For Each CrvOid As ObjectId In FigOpt.Value.GetObjectIds()
                                                                Dim CgCrv As Autodesk.AutoCAD.DatabaseServices.Curve
                                                                '
                                                                CgCrv = TryCast(CrvOid.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Curve)
                                                                If CgCrv Is Nothing Then Continue For
                                                                ' False keeps the closest point within the curve's
                                                                ' own extent rather than on an extension of it.
                                                                CurPn3 = CgCrv.GetClosestPointTo(RotPn3, False)
                                                                ' A curve counts only when the label lies on it,
                                                                ' within 0.0001 drawing units. The first such curve
                                                                ' in selection order sets the angle, and Exit For
                                                                ' stops the search.
                                                                If SupExtPoint3d.DistanceTo(CurPn3, RotPn3, False) < 0.0001 Then
                                                                    ' The curve's direction at the touching point, from
                                                                    ' SupExtCurve.DirectionAtPoint, is an azimuth.
                                                                    ' GenMath.Azimuth2Math converts it to the math angle
                                                                    ' that RotationAngle uses.
                                                                    AthLbl = SupExtCurve.DirectionAtPoint(CgCrv, CurPn3, 0.1)
                                                                    CgLbl.RotationAngle = GenMath.Azimuth2Math(AthLbl)
                                                                    Exit For
                                                                End If
                                                            Next CrvOid
                                                            '
                                                            If Not ReqRes.Value.Equals(0.0) Then
                                                                CgLbl.RotationAngle += GenDouble.ToRadians(ReqRes.Value)
                                                            End If
                                                            '
                                                        End If
                                                        '
                                                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                                    Next RotOid
                                                    '
                                                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                                                End If
                                                '
                                            Case "Snap"
                                                Dim CgLbl As SurfaceElevationLabel
                                                Dim RotPn3 As Point3d
                                                Dim NthLin As Point3d
                                                Dim SthLin As Point3d
                                                Dim AthLbl As Double
                                                '
                                                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", RotLst.Count)
                                                '
                                                For Each RotOid As ObjectId In RotLst
                                                    CgLbl = CType(RotOid.GetObject(OpenMode.ForWrite), SurfaceElevationLabel)
                                                    If CgLbl.FeatureId.Equals(FteOid) Then
                                                        ' The label's plan location is the starting point
                                                        ' for the two snaps below.
                                                        RotPn3 = SupExtPoint2d.To3D(CgLbl.Location)
                                                        Try
                                                            ' The nearest-point snap finds linework near the
                                                            ' label. An endpoint snap from that point then finds
                                                            ' a second point, and the angle from the first point
                                                            ' to the second becomes the rotation.
                                                            NthLin = SupExtEditor.ActEdt.Snap("_NEA", RotPn3)
                                                            SthLin = SupExtEditor.ActEdt.Snap("_END", NthLin)
                                                            AthLbl = SupExtMath.AngleMath(NthLin, SthLin)
                                                            CgLbl.RotationAngle = AthLbl
                                                        Catch exp As Exception
                                                        End Try
                                                        If Not ReqRes.Value.Equals(0.0) Then
                                                            CgLbl.RotationAngle += GenDouble.ToRadians(ReqRes.Value)
                                                        End If
                                                    End If
                                                    ' The progress meter is bumped for every selected
                                                    ' label, including labels skipped because they
                                                    ' belong to another surface.
                                                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                                Next RotOid
                                                '
                                                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                                        End Select
                                    End If
                                End If
                            End If
                            '
                            '==========================================================================================================================
                        Case "Stats"
                            '
                            Dim FilLst As List(Of TypedValue)
                            Dim ElvStr As String
                            Dim UseTpl As String
                            Dim SelStt As PromptSelectionResult
                            '
                            FilLst = New List(Of TypedValue)
                            ' Format string for the elevation values, taken from the drawing's
                            ' linear-units setting through GenFormat.FormatStr.
                            ElvStr = CStr(GenFormat.FormatStr(SupExtDatabase.ActDbs.Lunits, False))
                            UseTpl = CStr(GenRegistry.RegGetValue(CtkNam, CmdNam, "StaTpl", "Min: [Min]\PMax: [Max]\PAvg: [Avg]"))
                            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Elevation Labels ...")
                            FilLst.Add(New TypedValue(DxfCode.Start, "AECC_SURFACE_ELEVATION_LABEL"))
                            SelStt = SupExtEditor.ActEdt.GetSelection(New SelectionFilter(FilLst.ToArray()))
                            If (SelStt.Status = PromptStatus.OK) Then
                                Dim AcElv As List(Of Double)
                                Dim CgLbl As SurfaceElevationLabel
                                Dim AttOid As ObjectId
                                Dim LocPnt As Point2d
                                Dim ElvNew As Double
                                Dim Locptn As PromptPointOptions
                                Dim LocRes As PromptPointResult
                                Dim MTxObj As MText
                                Dim TxtOpt As PromptStringOptions
                                Dim TxtRes As PromptResult
                                '
                                AcElv = New List(Of Double)
                                '
                                For Each ElvOid As ObjectId In SelStt.Value.GetObjectIds()
                                    CgLbl = CType(AcTrn.GetObject(ElvOid, OpenMode.ForRead), SurfaceElevationLabel)
                                    AttOid = CgLbl.FeatureId
                                    ' Only labels on the selected surface add to the statistics.
                                    ' Each one adds the surface elevation sampled at its location,
                                    ' and a label from another surface sets the mismatch message.
                                    If AttOid = FteOid Then
                                        '
                                        LocPnt = CgLbl.Location
                                        ElvNew = CgSrf.FindElevationAtXY(LocPnt.X, LocPnt.Y)
                                        AcElv.Add(ElvNew)
                                    Else
                                        PMsg = "DS> One or more labels did not belong to the selected surface."
                                    End If
                                Next ElvOid
                                ' The three values are echoed to the command line before the
                                ' label-point prompt, so the user sees them even if no text is
                                ' placed.
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Minimum:" & GenDouble.Minimum(AcElv), True)
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Maximum:" & GenDouble.Maximum(AcElv), True)
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Average:" & GenDouble.Average(AcElv), True)
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Template:" & UseTpl, True)
                                '
                                Locptn = New PromptPointOptions(vbLf & "DS> Label Point:")
                                ' Besides picking a point, the user can type the Template keyword
                                ' to edit the template instead of placing text.
                                Locptn.Keywords.Add("Template")
                                LocRes = SupExtEditor.ActEdt.GetPoint(Locptn)
                                If LocRes.Status = PromptStatus.OK Then
                                    ' Each token in the template is matched with the formatted
                                    ' statistic, and the resulting text becomes a new MText at the
                                    ' picked point in the current space.
                                    GenStrings.ContainsReplace(UseTpl, "[Min]", GenDouble.Minimum(AcElv).ToString(ElvStr))
                                    GenStrings.ContainsReplace(UseTpl, "[Max]", GenDouble.Maximum(AcElv).ToString(ElvStr))
                                    GenStrings.ContainsReplace(UseTpl, "[Avg]", GenDouble.Average(AcElv).ToString(ElvStr))
                                    MTxObj = SupExtBlockRec.AddMtext(SupExtEditor.ActSpc, LocRes.Value, UseTpl)
                                ElseIf LocRes.Status = PromptStatus.Keyword Then
                                    Select Case LocRes.StringResult
                                        Case "Template"
                                            ' The prompt offers the current template so it can be
                                            ' edited in place.
                                            TxtOpt = New PromptStringOptions(vbCrLf & "DS> Template:")
                                            TxtOpt.DefaultValue() = UseTpl
                                            TxtRes = SupExtEditor.ActEdt.GetString(TxtOpt)
                                            '
                                            If TxtRes.Status = PromptStatus.OK Then
                                                ' Editing the template only saves it for later runs.
                                                ' No MText is placed in this pass, so the command
                                                ' must run again to use it.
                                                UseTpl = TxtRes.StringResult()
                                                GenRegistry.RegPutValue(CtkNam, CmdNam, "StaTpl", UseTpl)
                                            End If
                                    End Select
                                End If
                            End If
                    End Select
                End If
                '
                AcTrn.Commit()
            End Using
            '
            If PMsg.Length > 0 Then
                ' Shown only after commit, so a mismatch note from Export or Stats appears once
                ' the work is saved.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, PMsg, True)
            End If
            '
            SupExtEditor.DrawClear(SupExtEditor.ActEdt)
        End If
    End Sub
    '---------------------------------------------------------------------------------------------------------
#End Region
    '=========================================================================================================
End Module
