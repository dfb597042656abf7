Imports System.Windows.Forms
Imports System.IO
Imports Civil = Autodesk.Civil.ApplicationServices
Imports Acap = Autodesk.AutoCAD.ApplicationServices
Imports Acg = Autodesk.AutoCAD.Geometry
Imports Acdb = Autodesk.AutoCAD.DatabaseServices
Imports Aced = Autodesk.AutoCAD.EditorInput
Imports Cdb = Autodesk.Civil.DatabaseServices
Imports DotNetSupp

Partial Public Module SurCmdUtils

#Region "Surface Management Tools - Valley Fill"

    ' ///////////////////////////////////////////////////////////////////////////////////////////
    ' // Surface Valley Fill - Public Functions
    ' ///////////////////////////////////////////////////////////////////////////////////////////
    '
    Public Sub ValleyFill()
        '
        SetCommandHelp(ActEdt, "")
        '
        ' Set The Command Key For The Registry
        '
        Dim Com_Key As String = "SurValFil"
        '
        ' Do Some Work
        '
        Using Trans As Acdb.Transaction = ActDbs.TransactionManager.StartTransaction()
            '
            ' Get ModelSpace BlockTableRecord
            '
            Dim BTR_MPS As Acdb.BlockTableRecord = ModelSpace(ActDbs(), Acdb.OpenMode.ForWrite)
            '
            ' Prompt User To Select Surface
            '
            EchoString(ActEdt, "DS> Select Ground Surface ...", True)
            Dim SURUSR As Surfaces.SurfaceInfo = Surfaces.EditorSelect()
            '
            ' Make Sure A Valid Surface Was Selected
            '
            If SURUSR.ValRes Then
                '
                ' Ask User For The Stream Centerline Object
                '
                Dim PTO_CEN As New Aced.PromptEntityOptions("" & vbLf & "DS> Select Stream Centerline:")
                ' The reject message has to be set before AddAllowedClass; the AutoCAD API throws
                ' if a class filter is added without one.
                PTO_CEN.SetRejectMessage("DS> Invalid Object Selected !!!")
                ' True asks for an exact class match, so types derived from these two are rejected
                ' at the prompt.
                PTO_CEN.AddAllowedClass(GetType(Acdb.Polyline3d), True)
                PTO_CEN.AddAllowedClass(GetType(Cdb.FeatureLine), True)
                Dim PTR_CEN As Aced.PromptEntityResult = ActEdt.GetEntity(PTO_CEN)
                If PTR_CEN.Status = Aced.PromptStatus.OK Then
                    '
                    ' Ask User For Valley Fill Sampling Interval - Read From Registry
                    '
                    Dim PDO_DST As New Aced.PromptDistanceOptions("" & vbCrLf & "DS> Distance Along Interval:")
                    ' First use offers 10.0, and the entered interval is saved only after the
                    ' prompt returns OK.
                    PDO_DST.DefaultValue = RegGetValue("C3DTools", Com_Key, "IntVal", 10.0)
                    PDO_DST.AllowNone = True
                    Dim PDR_DST As Aced.PromptDoubleResult = ActEdt.GetDistance(PDO_DST)
                    If PDR_DST.Status = Aced.PromptStatus.OK AndAlso PDR_DST.Value > 0.0 Then
                        '
                        ' Write The Default Sampling Interval To The Registry
                        '
                        RegPutValue("C3DTools", Com_Key, "IntVal", PDR_DST.Value)
                        '
                        ' Work Object Depending On Type
                        '
                        Dim CrvCen As Acdb.Curve = Nothing
                        ' The match is on the DXF class name. The prompt lets only these two
                        ' through, and any other class leaves CrvCen Nothing so the check below
                        ' skips the work. For a feature line, its base curve stands in as the 3D
                        ' centerline.
                        Select Case PTR_CEN.ObjectId.ObjectClass.Name
                            Case "AcDb3dPolyline" : CrvCen = PTR_CEN.ObjectId.GetObject(Acdb.OpenMode.ForRead)
                            Case "AeccDbFeatureLine" : CrvCen = CType(PTR_CEN.ObjectId.GetObject(Acdb.OpenMode.ForRead), Cdb.FeatureLine).BaseCurve
                        End Select
                        If CrvCen IsNot Nothing Then
                            '
                            ' Flatten The Centerline
                            '
                            Dim CrvFlt As Acdb.Curve = CrvCen.Flattened()
                            ' Stations are spaced along this plan length, from 0 to the last
                            ' multiple of the interval that does not pass it. A length of 95 with
                            ' an interval of 10 gives 10 stations, 0 to 90, so the far end is
                            ' sampled only when the length is an exact multiple.
                            Dim DblLen As Double = CrvFlt.Length2D()
                            '
                            ' Surface Must Be Active To Use Function
                            '
                            Surfaces.Activate(SURUSR.SurNam)
                            '
                            ' Loop Through The Corridor Centerline Length At Defined Intervals
                            '
                            For DblCnt As Double = 0 To DblLen Step PDR_DST.Value
                                '
                                ' Get The Centerline Point
                                '
                                Dim PntCen As Acg.Point3d = CrvFlt.GetPointAtDist(DblCnt)
                                ' Stations are measured on the flattened copy, and this maps each
                                ' one back onto the 3D centerline within its ends, so the cross
                                ' line starts from the stream's own elevation.
                                Dim PntCln As Acg.Point3d = CrvCen.GetClosestPointTo(PntCen, Acg.Vector3d.ZAxis, False)
                                '
                                ' Get 90 Degree Direction Angles At Corridor Centerline Point
                                '
                                Dim DblAng As Double = SupExtCurve.DirectionAtPoint(CrvFlt, PntCen, 0.01)
                                ' Adding 270 and 90 to the plan direction gives the two
                                ' perpendiculars, one to each side of the stream.
                                Dim DblAn1 As Double = DblAng + 270.0
                                Dim DblAn2 As Double = DblAng + 90.0
                                '
                                ' Get Two Points Based On The Radius And Direction
                                '
                                Dim PntSc1 As Acg.Point3d = SupExtPoint3d.PointPolar(PntCln, DblAn1, 1.0)
                                ' These points at 1.0 only fix a direction from PntCln; the drawn
                                ' line runs between the surface intersections found next, not
                                ' between these points.
                                Dim PntSc2 As Acg.Point3d = SupExtPoint3d.PointPolar(PntCln, DblAn2, 1.0)
                                '
                                ' Intersect These Points With The Surface
                                '
                                Dim Int_P1 As Acg.Point3d = Surfaces.Intersection(SURUSR.SurNam, PntCln, PntSc1)
                                Dim Int_P2 As Acg.Point3d = Surfaces.Intersection(SURUSR.SurNam, PntCln, PntSc2)
                                '
                                ' Creates Line From Two Intersection Points
                                '
                                If Int_P1.Z > 0.0 AndAlso Int_P2.Z > 0.0 Then
                                    ' A line is drawn only when both intersections have a Z above
                                    ' zero, so if either side is at or below zero the station gets
                                    ' no line.
                                    SupExtBlockRec.AddLine(BTR_MPS, Int_P1, Int_P2)
                                End If
                            Next
                            '
                            ' Deactivate The Surface
                            '
                            Surfaces.Deactivate()
                        End If
                    End If
                End If
            End If
            '
            ' Commit The Transaction
            '
            Trans.Commit()
        End Using
    End Sub
#End Region

#Region "Import Surface DEM And TIN Files"

    ' ///////////////////////////////////////////////////////////////////////////////////////////
    ' // Import Surface Grid And Tin Files - Public Functions
    ' ///////////////////////////////////////////////////////////////////////////////////////////
    '
    Public Sub Import()
        '
        SetCommandHelp(ActEdt, "")
        '
        ' Use Dialog Box To Select The Files That Will Be Imported
        '
        Using DlgOpen As New OpenFileDialog

            Dim StrTit As String = "Select Surface Files"
            Dim StrFil As String = ExtFilters(ComSurFileIO.SurImpFmtList)
            '
            ' Define Dialog Settings
            '
            DlgOpen.Title = StrTit
            DlgOpen.Filter = StrFil
            DlgOpen.Multiselect = True
            '
            ' Select The Input DEM File
            '
            If DlgOpen.ShowDialog() = DialogResult.OK Then


                Dim GrdExt As String = ExtString(GridSupport.GrdImportFilters()).ToUpper()
                Dim TinExt As String = ExtString(TinSupport.TinImportFilters()).ToUpper()
                '
                ' Import  Surface Files
                '
                Using TrnTmp As Acdb.Transaction = ActDbs.TransactionManager.StartTransaction()
                    '
                    ' Loop Through Files
                    '
                    For Each FleImp As String In DlgOpen.FileNames
                        '
                        Dim DatStr As DateTime = Now
                        ' The surface takes the file name without its extension, so two selected
                        ' files with the same name in different folders ask for the same surface
                        ' name.
                        Dim SurNam As String = Path.GetFileNameWithoutExtension(FleImp)
                        Dim StrExt As String = Path.GetExtension(FleImp).ToUpper()
                        '
                        ' Import A Grid Or Tin File
                        '
                        EchoString(ActEdt, "DS> Importing File [" & SurNam & "] ... ", False)
                        DoEvents()
                        ' Extensions are tested as substrings of one upper-cased string built from
                        ' each filter list. The grid list is checked first, so an extension found
                        ' in both goes to the grid import, and one found in neither is skipped
                        ' with only the timing line printed.
                        If GrdExt.Contains(StrExt) Then
                            Surfaces.ImportGrid(FleImp, SurNam, "")
                        Else
                            If TinExt.Contains(StrExt) Then Surfaces.ImportTin(FleImp, SurNam, "")
                        End If
                        '
                        ' Notify Elapsed Time And Active Drawing Name
                        '
                        EchoString(ActEdt, "DS> Importing File [" & SurNam & "] ... " & Now.Subtract(DatStr).TotalSeconds.ToString("0.0000 Seconds"), True)
                        DoEvents()
                    Next FleImp
                    '
                    ' Commit The Transaction
                    '
                    TrnTmp.Commit()

                End Using

            End If
            '
        End Using
    End Sub
#End Region

#Region "Surface Management Tools - Multiple Commands"

    ' ///////////////////////////////////////////////////////////////////////////////////////////
    ' // Surface Multiple Commands - Public Functions
    ' ///////////////////////////////////////////////////////////////////////////////////////////
    '
    Public Sub MultiCommands()
        '
        SetCommandHelp(ActEdt, "")
        '
        ' Set The Command Key For The Registry
        '
        Dim Com_Key As String = "SurMulCmd"
        '
        ' Select Surfaces To Be Processed
        '
        Dim SelLst As New List(Of Acdb.TypedValue)
        ' One DXF start-code filter with a comma list matches either TIN or grid surfaces, and no
        ' other object can be picked.
        SelLst.Add(New Acdb.TypedValue(CInt(Acdb.DxfCode.Start), "AECC_TIN_SURFACE,AECC_GRID_SURFACE"))
        Dim SsoFlt As New Aced.SelectionFilter(SelLst.ToArray)
        '
        ' Prompt User To Select Surfaces
        '
        Dim PsrUsr As Aced.PromptSelectionResult = ActEdt.GetSelection(SsoFlt)

        If PsrUsr.Status = Aced.PromptStatus.OK Then
            '
            ' User Commands
            '
            Dim StrCmd(2) As String
            ' These strings are both the prompt keywords and the Select Case labels below, so
            ' renaming one changes both.
            StrCmd(0) = "Rebuild"
            StrCmd(1) = "Snapshot"
            StrCmd(2) = "Unsnap"
            '
            Dim StrDef As String = CType(RegGetValue("C3DTools", Com_Key, "PriOpt", "Rebuild"), String)
            Dim PrsOpt As New Aced.PromptKeywordOptions("" & vbCrLf & "DS> Option")
            PrsOpt.Keywords.Add(StrCmd(0))
            PrsOpt.Keywords.Add(StrCmd(1))
            PrsOpt.Keywords.Add(StrCmd(2))
            PrsOpt.Keywords.Default = StrDef
            '
            ' Ask User For The Option
            '
            Dim PrsRes As Aced.PromptResult = ActEdt.GetKeywords(PrsOpt)
            '
            ' Create ObjectId Collection Of The Selected Objects
            '
            If PrsRes.Status = Aced.PromptStatus.OK Then
                '
                ' Set The Default Operation
                '
                RegPutValue("C3DTools", Com_Key, "PriOpt", PrsRes.StringResult)
                '
                ' Make ObjectId Collection Of Selected Objects
                '
                Dim SoiSel As New Acdb.ObjectIdCollection(PsrUsr.Value.GetObjectIds)

                ' 
                ' Start Work On The Selected Surfaces
                ' 
                Select Case PrsRes.StringResult
                    ' Each option runs all selected surfaces in one transaction. An exception on
                    ' any surface leaves Commit unreached, and the Using block aborts every change
                    ' in the batch.
                    Case StrCmd(0) ' Rebuild
                        '
                        ' Rebuild Surfaces
                        '
                        Using Trans As Acdb.Transaction = ActDbs.TransactionManager.StartTransaction()
                            '
                            ' Rebuild Surfaces
                            '
                            For Each SURITR As Acdb.ObjectId In SoiSel
                                '
                                ' Get The Surface And Make It Writeable
                                '
                                Dim SurObj As Cdb.Surface = SURITR.GetObject(Acdb.OpenMode.ForWrite)
                                '
                                ' Rebuild The Surface
                                '
                                SurObj.Rebuild()
                                ' A surface with a snapshot has it rebuilt after the surface
                                ' itself, so the snapshot follows the fresh rebuild; a surface
                                ' without one is only rebuilt.
                                If SurObj.HasSnapshot Then SurObj.RebuildSnapshot()

                            Next

                            ' Commit The Transaction
                            Trans.Commit()
                        End Using
                        '
                    Case StrCmd(1) ' Snapshot
                        '
                        ' Create Snapshot
                        '
                        Using Trans As Acdb.Transaction = ActDbs.TransactionManager.StartTransaction()
                            '
                            ' Create A Snapshot
                            '
                            For Each SURITR As Acdb.ObjectId In SoiSel
                                '
                                ' Get The Surface And Make It Writeable
                                '
                                Dim SurObj As Cdb.Surface = SURITR.GetObject(Acdb.OpenMode.ForWrite)
                                '
                                ' Create The Snapshot Surface
                                '
                                SurObj.CreateSnapshot()

                            Next

                            ' Commit The Transaction
                            Trans.Commit()
                        End Using
                    Case StrCmd(2) ' Unsnap
                        '
                        ' Remove Surface Snapshot
                        '
                        Using Trans As Acdb.Transaction = ActDbs.TransactionManager.StartTransaction()
                            '
                            ' Remove Snapshot
                            '
                            For Each SURITR As Acdb.ObjectId In SoiSel
                                '
                                ' Get The Surface And Make It Writeable
                                '
                                Dim SurObj As Cdb.Surface = SURITR.GetObject(Acdb.OpenMode.ForWrite)
                                '
                                ' Remove The Snapshot
                                '
                                SurObj.RemoveSnapshot()

                            Next

                            ' Commit The Transaction
                            Trans.Commit()
                        End Using
                End Select
                '
            End If
            '
        End If
        '
    End Sub
#End Region

#Region "Import Multiple DEM Files"

    ' ///////////////////////////////////////////////////////////////////////////////////////////
    ' // Import Multiple DEM Files
    ' ///////////////////////////////////////////////////////////////////////////////////////////
    '
    ' ///////////////////////////////////////////////////////////////////////////////////////////
    ' // Import DEM Files - Public Functions
    ' 
    Public Sub MultiDEM()
        '
        ' Display The File Dialog
        '
        Using FdgOpn As New OpenFileDialog
            '
            FdgOpn.Filter =
                "All Supported Formats|*.asc;*.adf;*.tif;*.dem|" &
                "ESRI Ascii (*.asc)|*.asc|" &
                "ESRI Binary (*.adf)|*.adf|" &
                "GeoTiff (*.tif)|*.tif|" &
                "USGS DEM (*.dem)|*.dem"
            FdgOpn.Multiselect = True

            '
            ' Use ShowDialog To Display The Dialog Box, And In The Result Is Ok, Process The File
            '
            If FdgOpn.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                '
                ' Get An Editor Reference
                '
                Dim EdTor As Aced.Editor = Acap.Core.Application.DocumentManager.MdiActiveDocument.Editor

                ' No default keyword is set, so a cancelled prompt ends the command without
                ' importing anything.
                Dim PDO As New Aced.PromptKeywordOptions(vbCrLf + "DS> Import Option:")
                PDO.Keywords.Add("Combined")
                PDO.Keywords.Add("Separate")
                Dim PDR As Aced.PromptResult = EdTor.GetKeywords(PDO)

                If PDR.Status = Aced.PromptStatus.OK Then
                    Select Case PDR.StringResult
                        Case "Combined"

                            '
                            ' Create One TIN Surface And Add All Surfaces From The File Dialog
                            '
                            Dim SurNam As String = System.Guid.NewGuid().ToString()

                            ' The GUID gives a new surface name on every run, so repeated imports
                            ' never reuse an earlier name.
                            Using Trans As Acdb.Transaction = Acap.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()

                                ' This takes the first surface style in the drawing, so the
                                ' drawing needs at least one surface style.
                                Dim SurUid As Autodesk.AutoCAD.DatabaseServices.ObjectId = Civil.CivilApplication.ActiveDocument.Styles.SurfaceStyles(0)
                                Dim SurOid As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.Civil.DatabaseServices.TinSurface.Create(SurNam, SurUid)
                                Dim TinSur As Autodesk.Civil.DatabaseServices.TinSurface = SurOid.GetObject(Acdb.OpenMode.ForWrite)

                                For Each FleNam As String In FdgOpn.FileNames
                                    EdTor.WriteMessage(vbLf & "Processing: " & FleNam)
                                    ' Every file goes into the definition of the one TIN surface,
                                    ' in the order the dialog returns them.
                                    TinSur.DEMFilesDefinition.AddDEMFile(FleNam)
                                    DoEvents()
                                Next

                                ' Commit The Transaction
                                Trans.Commit()
                            End Using
                        Case "Separate"
                            Dim DocDbs As Acdb.Database = Acap.Core.Application.DocumentManager.MdiActiveDocument.Database
                            Using Trans As Acdb.Transaction = DocDbs.TransactionManager.StartTransaction()
                                '
                                ' Create One Grid Surface For Each File From The File Dialog
                                '
                                For Each FleNam As String In FdgOpn.FileNames
                                    EdTor.WriteMessage(vbLf & "Processing: " & FleNam)
                                    ' Each file makes its own grid surface in the active drawing's
                                    ' database.
                                    Autodesk.Civil.DatabaseServices.GridSurface.CreateFromDEM(DocDbs, FleNam)
                                    DoEvents()
                                Next

                                ' Commit The Transaction
                                Trans.Commit()
                            End Using
                    End Select
                End If

            End If
            '
        End Using
    End Sub
#End Region

#Region "Surface Management Tools - Point Editor"

    Public Sub PointEdit()
        '
        SetCommandHelp(ActEdt, "")
        '
        ' Set The Command Key For The Registry
        '
        Dim Com_Key As String = "SurPntEdt"
        '
        ' Define A Surface Information Structure For The User Selected Surface
        '
        Dim SURUSR As New Surfaces.SurfaceInfo
        '
        ' Select The Surface To Work With
        '
        Using Trans As Acdb.Transaction = ActDbs.TransactionManager.StartTransaction
            '
            ' Ask User To Select Surface
            '
            EchoString(ActEdt, "DS> Select Surface ...", True)
            SURUSR = Surfaces.EditorSelect()
            '
            ' Commit The Transaction
            '
            Trans.Commit()

        End Using
        '
        ' Check Return Value Of Surface Selection
        '
        If SURUSR.ValRes = False Then Exit Sub
        '
        ' Define The Surface Point Change Methods: Boundary Or Tags
        '
        Dim StrCmd(1) As String
        StrCmd(0) = "Boundary"
        StrCmd(1) = "Tags"
        '
        Dim PKO_OPT As New Aced.PromptKeywordOptions("" & vbCrLf & "DS> Method:")
        PKO_OPT.Keywords.Add(StrCmd(0))
        PKO_OPT.Keywords.Add(StrCmd(1))
        ' The method default comes from the registry, "Boundary" on first use, and is saved as
        ' soon as a keyword is chosen.
        PKO_OPT.Keywords.Default = CType(RegGetValue("C3DTools", Com_Key, "MthOpt", StrCmd(0)), String)
        '
        ' Ask User For The Option
        '
        Dim PDR_RES As Aced.PromptResult = ActEdt.GetKeywords(PKO_OPT)
        '
        ' Make Sure The User Selected Something
        '
        If PDR_RES.Status <> Aced.PromptStatus.OK AndAlso PDR_RES.Status <> Aced.PromptStatus.Keyword Then Exit Sub
        '
        ' Set The Default Operation
        '
        RegPutValue("C3DTools", Com_Key, "MthOpt", PDR_RES.StringResult)
        '
        Select Case PDR_RES.StringResult
            Case StrCmd(0) ' Thinning Surface Using A Boundary Object
                '
                ' Ask For The Boundary Selection
                '
                Dim PEO_BND As New Aced.PromptEntityOptions("" & vbCrLf & "DS> Closed Object:")
                Dim STV_BND As New List(Of Acdb.TypedValue)
                STV_BND.Add(New Acdb.TypedValue(CInt(Acdb.DxfCode.Start), "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
                Dim PER_BND As Aced.PromptEntityResult = ActEdt.GetEntity(PEO_BND)
                If PER_BND.Status <> Aced.PromptStatus.OK OrElse Array.IndexOf(CStr(STV_BND(0).Value).Split(","c), PER_BND.ObjectId.ObjectClass.DxfName) < 0 Then Exit Sub
                '
                ' Ask User If Changes Are Absolute Or Relateive To The Existing
                '
                Dim StrCmd2(1) As String
                StrCmd2(0) = "Absolute"
                StrCmd2(1) = "Relative"
                '
                Dim StrDef As String = CType(RegGetValue("C3DTools", Com_Key, "VerOpt", StrCmd2(0)), String)
                Dim PKO_AOR As New Aced.PromptKeywordOptions("" & vbCrLf & "DS> Change:")
                PKO_AOR.Keywords.Add(StrCmd2(0))
                PKO_AOR.Keywords.Add(StrCmd2(1))
                PKO_AOR.Keywords.Default = StrDef


                Dim PDR_AOR As Aced.PromptResult = ActEdt.GetKeywords(PKO_AOR)
                If PDR_AOR.Status <> Aced.PromptStatus.OK AndAlso PDR_AOR.Status <> Aced.PromptStatus.Keyword Then Exit Sub
                '
                ' Get The Surface Thinning Boundary Object
                '
                Using Trans As Acdb.Transaction = ActDbs.TransactionManager.StartTransaction
                    '
                    ' Ask User For The Elevation Change
                    '
                    Dim Lvl_CHG As Integer = CInt(IIf(PDR_AOR.StringResult = StrCmd2(0), 1, -1))

                    Dim ObjOid As Acdb.ObjectId = PER_BND.ObjectId
                    Dim EntBnd As Acdb.Entity = ObjOid.GetObject(Acdb.OpenMode.ForRead)
                    Dim PntBnd As List(Of Acg.Point3d) = SupExtEntity.Points(EntBnd, -1.0)
                    Dim BndExt As Acdb.Extents3d = SupExtPoint3d.Extents(PntBnd)
                    Dim PdoVal As New Aced.PromptDoubleOptions("" & vbCrLf & "DS> " & PDR_AOR.StringResult & " Value:")
                    ' The default offered is the boundary's elevation in both modes, so in
                    ' Relative mode accepting it raises the vertices by that amount, not by zero.
                    PdoVal.DefaultValue = SupExtEntity.GetElevation(EntBnd)
                    '
                    ' Ask For The Elevation Change And Make Sure The User Has Not Cancelled
                    '
                    Dim LvlChg As Aced.PromptDoubleResult = ActEdt.GetDouble(PdoVal)
                    If LvlChg.Status = Aced.PromptStatus.OK Then
                        '
                        ' Write The Default Option To The Registry
                        '
                        RegPutValue("C3DTools", Com_Key, "VerOpt", PDR_AOR.StringResult)
                        '
                        ' Perform The Operation
                        '
                        If SURUSR.SurTyp = "TIN" Then
                            Dim SurObj As Cdb.TinSurface = SURUSR.ObjOid.GetObject(Acdb.OpenMode.ForWrite)
                            ' Only vertices inside the polygon built from the boundary's points
                            ' are changed.
                            Dim SurVrt() As Cdb.TinSurfaceVertex = SurObj.GetVerticesInsideBorder(SupExtPntCollection.ToCollection(PntBnd))

                            Select Case PDR_AOR.StringResult
                                Case StrCmd2(0)
                                    ' Absolute sets every vertex inside the boundary to the value,
                                    ' while Relative adds it. A vertex at 102.0 with a value of
                                    ' 1.5 becomes 1.5 or 103.5.
                                    SurObj.SetVerticesElevation(SurVrt, LvlChg.Value)
                                Case StrCmd2(1)
                                    SurObj.RaiseVertices(SurVrt, LvlChg.Value)
                            End Select
                        Else
                            If SURUSR.SurTyp = "GRD" Then

                            End If
                        End If
                    End If
                    '
                    ' Commit The Transaction
                    '
                    Trans.Commit()
                End Using

                ActEdt.Regen()
            Case StrCmd(1) ' Surface Points Thinning Using Tags
                Dim PPO_CRN As New Aced.PromptPointOptions("" & vbCrLf & "DS> First Corner:")

                Dim PPR_CRN As Aced.PromptPointResult = ActEdt.GetPoint(PPO_CRN)
                If PPR_CRN.Status <> Aced.PromptStatus.OK Then Exit Sub
                '
                ' Create A Selection Window And Make Sure The Operation Is Not Cancelled
                '
                Dim PCO_CRN As New Aced.PromptCornerOptions("" & vbCrLf & "DS> Other Corner:", PPR_CRN.Value)
                Dim PPR_OCO As Aced.PromptPointResult = ActEdt.GetCorner(PCO_CRN)
                If PPR_OCO.Status <> Aced.PromptStatus.OK Then Exit Sub
                '
                ' Create The Extents
                '
                Dim ExtCrn As New Acdb.Extents3d
                ' Extents3d keeps min and max apart from corner order, so the window works
                ' whichever way it was dragged.
                ExtCrn.AddPoint(PPR_CRN.Value)
                ExtCrn.AddPoint(PPR_OCO.Value)
                '
                ' Find All The Surface Points Inside The Extents
                '
                Dim PtsFnd As New List(Of Acg.Point3d)

                Using Trans As Acdb.Transaction = ActDbs.TransactionManager.StartTransaction
                    If SURUSR.SurTyp = "TIN" Then
                        Dim SurObj As Cdb.TinSurface = SURUSR.ObjOid.GetObject(Acdb.OpenMode.ForRead)
                        ' The window's corners make a closed border for the vertex search on the
                        ' TIN.
                        Dim BndObj As Acg.Point2dCollection = SupExtExtents3d.Points2D(ExtCrn)
                        Dim tmpPdt() As Cdb.TinSurfaceVertex = SurObj.GetVerticesInsideBorder(SupExtPntCollection.ToCollection(BndObj))

                        For Each SurVrt As Cdb.TinSurfaceVertex In tmpPdt
                            If SupExtExtents3d.Encloses(ExtCrn, SurVrt.Location, True) Then
                                PtsFnd.Add(SurVrt.Location)
                            End If
                        Next
                    End If

                    Trans.Commit()
                End Using
                '
                ' Plot MTEXt Values At The Return Point Locations
                '
                Dim SoiTmp As New List(Of Acdb.ObjectId)
                ' LUPREC sets the tag decimals: with 2, an elevation of 102.3456 shows as
                ' "102.35". Edited values use the same precision.
                Dim IntPre As Integer = CInt(Acap.Core.Application.GetSystemVariable("LUPREC"))

                Using Trans As Acdb.Transaction = ActDbs.TransactionManager.StartTransaction
                    '
                    ' Create Text Parameters
                    '
                    Dim BtrAct As Acdb.BlockTableRecord = ModelSpace(ActDbs, Acdb.OpenMode.ForWrite)
                    '
                    ' Annotate The Points With Their Z Elevation
                    '
                    For Each PntZVl As Acg.Point3d In PtsFnd
                        '
                        ' Make The New MTEXT Value
                        '
                        Using MtxSur As New Acdb.MText
                            MtxSur.SetDatabaseDefaults()
                            ' The tag sits at the vertex itself, Z included, so its Z later serves
                            ' as the default elevation and its XY finds the vertex again.
                            MtxSur.Location = PntZVl
                            MtxSur.Contents = PntZVl.Z.ToString("F" & IntPre.ToString)
                            BtrAct.AppendEntity(MtxSur)
                            Trans.AddNewlyCreatedDBObject(MtxSur, True)
                            ' The ids are kept so every tag can be erased once the edit loop ends.
                            SoiTmp.Add(MtxSur.ObjectId)
                        End Using
                    Next PntZVl
                    '
                    ' Commit The Changes
                    '
                    Trans.Commit()
                End Using
                '
                ' Prompt The User To Change The Values Of The PN Values Until Done, When User Selects None, The End Key Is Pressed, Or Escape
                '
                Dim BlnEnd As Boolean = False

                Do Until BlnEnd = True
                    '
                    ' Ask For The PN Value To Change Its Z Elevation
                    '
                    Dim PEO_MTX As New Aced.PromptEntityOptions(vbLf & "DS> Select Tag:")
                    PEO_MTX.SetRejectMessage("DS> Selected Object Was Not Mtext !!!")
                    ' Any MText in the drawing is accepted here, not only the tags placed above,
                    ' and its XY is used to look up a vertex.
                    PEO_MTX.AddAllowedClass(GetType(Acdb.MText), True)
                    ' Enter with no selection returns None. It and Escape both fall to the Else
                    ' branch and end the loop.
                    PEO_MTX.AllowNone = True
                    Dim PER_MTX As Aced.PromptEntityResult = ActEdt.GetEntity(PEO_MTX)
                    '
                    ' If The Prompt Result Is Ok Update The Z Value
                    '
                    If PER_MTX.Status = Aced.PromptStatus.OK Then
                        Using Trans As Acdb.Transaction = ActDbs.TransactionManager.StartTransaction
                            Dim ObjOid As Acdb.ObjectId = PER_MTX.ObjectId
                            Dim SelTxt As Acdb.MText = ObjOid.GetObject(Acdb.OpenMode.ForWrite)
                            '
                            ' Ask User For The New Z Value
                            '
                            Dim PDO As New Aced.PromptDoubleOptions("" & vbCrLf & "DS> New Elevation:") With {.DefaultValue = SelTxt.Location.Z}
                            Dim PDR As Aced.PromptDoubleResult = ActEdt.GetDouble(PDO)

                            If PDR.Status = Aced.PromptStatus.OK Then
                                SelTxt.Contents = PDR.Value.ToString("F" & IntPre.ToString)
                                SupExtPoint3d.SetElevAbsolute(SelTxt.Location, PDR.Value)

                                If SURUSR.SurTyp = "TIN" Then
                                    Dim SurObj As Cdb.TinSurface = SURUSR.ObjOid.GetObject(Acdb.OpenMode.ForWrite)
                                    Dim SurVrt As Cdb.TinSurfaceVertex = SurObj.FindVertexAtXY(SelTxt.Location.X, SelTxt.Location.Y)

                                    SurObj.SetVertexElevation(SurVrt, PDR.Value)
                                End If

                            End If

                            Trans.Commit()
                        End Using
                        '
                        ' Otherwise, Set The End Flag To True
                        '
                    Else
                        BlnEnd = True
                    End If
                Loop
                '
                ' Erase The Temporary Text Values
                '
                Using Trans As Acdb.Transaction = ActDbs.TransactionManager.StartTransaction
                    ' The tags are erased only after the loop, in their own transaction, so they
                    ' stay visible for every edit.
                    ObjectErase(ActDbs, SoiTmp)
                    Trans.Commit()
                End Using

                ActEdt.Regen()
            ' Any other keyword result ends the command.
            Case Else
                '
                Exit Sub
        End Select
    End Sub
#End Region

End Module
