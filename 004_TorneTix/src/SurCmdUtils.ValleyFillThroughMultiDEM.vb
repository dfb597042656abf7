Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Imports System.IO
Imports System.Windows.Forms

Imports DotNetSupp

Partial Public Module SurCmdUtils		  'Surfaces Module
    '============================================================================================================
    '  Purpose: Generates section lines across the valley along the stream centerline.
    '
    ' Outputs:  Lines are generated in the model space across the valley at the defined interval.
    '
    ' Narrative: The flattened centerline is stepped through at the selected interval. At each station the
    '            section direction is taken perpendicular to the centerline and the points where the section
    '            meets the ground surface on either side are found. A line is added between the two points
    '            when both of them are found.
    '
    '============================================================================================================
    '  15-12-9  Corrected error in definition of valley sections by first snap along the valley centerline
    '  15-11-19 This program use to be called SideBankInterval
    '
    '============================================================================================================

    '------------------------------------------------------------------------------------------------------------
    ' 15-11-19, Use to be SideBankInterval
    '------------------------------------------------------------------------------------------------------------
    Public Sub ValleyFill()                                        'DS_SurValFil() 15-12-9

        'Dependencies:
        '   (1) Requires centerline feature line or 3D polyline

        SetCommandHelp(ActEdt, "")
        Dim APPCOM As String = "SurValFil"                          'Registry Write

        Using TRA As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim MS As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

            'Start by identifying and initializing the ground surface
            EchoString(ActEdt, "DS> Select Ground Surface ...", True)
            Dim SURINF As Surfaces.SurfaceInfo = Surfaces.EditorSelect()
            If SURINF.ValRes Then

                'Initialize the object selector
                Dim OBJOPT As New PromptEntityOptions(vbLf & "DS> Select Stream Centerline:")
                OBJOPT.SetRejectMessage("DS> Invalid Object Selected !!!")
                OBJOPT.AddAllowedClass(GetType(Polyline3d), True)
                OBJOPT.AddAllowedClass(GetType(FeatureLine), True)

                Dim OBJRES As PromptEntityResult = ActEdt.GetEntity(OBJOPT)
                If OBJRES.Status = PromptStatus.OK Then

                    'Initialize the section interval
                    Dim DSTOPT As New PromptDistanceOptions(vbCrLf & "DS> Distance Along Interval:")
                    ' The last used interval is the default, with 10.0 on the first run.
                    DSTOPT.DefaultValue = CDbl(DotNetSupp.GenRegistry.RegGetValue("C3DTools", APPCOM, "IntVal", 10.0))
                    DSTOPT.AllowNone = True
                    ' A zero interval would make the station loop never advance, so zero is
                    ' refused here.
                    DSTOPT.AllowZero = False
                    Dim DSTRES As PromptDoubleResult = ActEdt.GetDistance(DSTOPT)

                    If DSTRES.Status = PromptStatus.OK Then
                        Dim BASLIN As Curve = Nothing
                        ' The interval is saved only after a valid entry, so a cancelled prompt
                        ' keeps the previous default.
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", APPCOM, "IntVal", DSTRES.Value)

                        With OBJRES.ObjectId
                            ' Only these two class names set BASLIN; any other type leaves it
                            ' Nothing and no sections are drawn.
                            Select Case .ObjectClass.Name
                                Case "AcDb3dPolyline"
                                    BASLIN = OBJRES.ObjectId.GetObject(OpenMode.ForRead)
                                Case "AeccDbFeatureLine"
                                    Dim FLN As FeatureLine = OBJRES.ObjectId.GetObject(OpenMode.ForRead)
                                    ' For a feature line its base curve serves as the centerline.
                                    BASLIN = FLN.BaseCurve
                            End Select
                        End With

                        If BASLIN IsNot Nothing Then

                            'Generate a flattened version of the base curve
                            Dim BASFLT As Curve = Flattened(BASLIN)
                            Dim BASLEN As Double = Length2D(BASFLT)

                            'Step through centerline curve at specified interval and generate section lines
                            Dim PNTMSS As Point3d		'Midpoint Section
                            Dim PNTBAS As Point3d		'Point on the Base Curve
                            Dim DIRSEC As Double		'Section Direction
                            Dim DIRLFT As Double		'Direction to Left-side
                            Dim DIRRHT As Double		'Direction to Right-side
                            Dim SECLFT As Point3d		'Left-side Point
                            Dim SECRHT As Point3d		'Right-side Point
                            Dim FNDLFT As Point3d		'Left-side Found Point
                            Dim FNDRHT As Point3d		'Right-side Found Point
                            Dim LINOID As ObjectId		'Line ObjectID of created line

                            ' The surface stays active for the whole loop because every
                            ' Intersection call inside it relies on it; Deactivate must follow the
                            ' loop.
                            Surfaces.Activate(SURINF.SurNam)		'Activates the 3D Surface
                            ' Stations run 0, interval, 2 x interval and so on while they do not
                            ' pass BASLEN; with BASLEN 95 and interval 10 the last section is at
                            ' 90, so the end of the centerline gets one only when its length is a
                            ' multiple of the interval.
                            For DSTDST As Double = 0 To BASLEN Step DSTRES.Value
                                PNTMSS = BASFLT.GetPointAtDist(DSTDST)				 'The flattened point on the curve

                                ' The station is measured on the flattened curve, so it is mapped
                                ' back to the 3D centerline to start the section at the stream's
                                ' real elevation.
                                PNTBAS = BASLIN.GetClosestPointTo(PNTMSS, Vector3d.ZAxis, False)		 'The 3D Point on the curve near the flat
                                ' Direction is taken from the flattened curve so the section angle
                                ' is a plan direction unaffected by the centerline grade.
                                DIRSEC = DirectionAtPoint(BASFLT, PNTMSS, 0.01)	      'Flattened point as AutoCAD uses 2D
                                ' Adding 270 and 90 gives the two perpendiculars; the sums are not
                                ' wrapped, so a direction of 300 gives 570 and 390.
                                DIRLFT = DIRSEC + 270
                                DIRRHT = DIRSEC + 90
                                ' These points lie one unit away and only fix the search direction
                                ' for the surface intersection; the distance is not the section
                                ' width.
                                SECLFT = PointPolar(PNTBAS, DIRLFT, 1)
                                SECRHT = PointPolar(PNTBAS, DIRRHT, 1)

                                'Find the points where the sections meet the surface
                                FNDLFT = Surfaces.Intersection(SURINF.SurNam, PNTBAS, SECLFT)
                                FNDRHT = Surfaces.Intersection(SURINF.SurNam, PNTBAS, SECRHT)

                                'Add line
                                If FNDLFT.Z > 0 AndAlso FNDRHT.Z > 0 Then LINOID = AddLine(MS, FNDLFT, FNDRHT)
                            Next
                            Surfaces.Deactivate()      'Deactivates the 3D Surface
                        End If
                    End If
                End If
            End If

            'End of transaction
            TRA.Commit()
        End Using 'transaction
    End Sub

    '------------------------------------------------------------------------------------------------------------
    ' 15-11-18 Imports grid and TIN surface files based on their extension
    '------------------------------------------------------------------------------------------------------------
    Public Sub Import()                                         'DS_SurImpFil() 15-11-18

        SetCommandHelp(ActEdt, "")

        Using IMPDLG As New OpenFileDialog()
            IMPDLG.Title = "Select Surface Files"
            IMPDLG.Filter = DotNetSupp.GenSystem.ExtFilters(ComSurFileIO.SurImpFmtList)
            IMPDLG.Multiselect = True
            If IMPDLG.ShowDialog() <> DialogResult.OK Then Exit Sub

            ' Both lists are upper-cased to match the upper-cased extension below.
            Dim GRDFIL As String = DotNetSupp.GenSystem.ExtString(GridSupport.GrdImportFilters).ToUpper
            Dim TINFIL As String = DotNetSupp.GenSystem.ExtString(TinSupport.TinImportFilters).ToUpper

            Using TRA As Transaction = ActDbs.TransactionManager.StartTransaction()
                For Each FILNAM As String In IMPDLG.FileNames
                    Dim ATTIME As Date = Now    'Start time evaluation
                    Dim FILTYP As String        'File type
                    ' The surface takes the file name without its extension.
                    Dim SURNAM As String = System.IO.Path.GetFileNameWithoutExtension(FILNAM)
                    EchoString(ActEdt, "DS> Importing File [" & SURNAM & "] ... ", False)
                    ' Lets the echo appear before a long import starts.
                    DotNetSupp.GenSystem.DoEvents()

                    FILTYP = IO.Path.GetExtension(FILNAM).ToUpper

                    ' Grid extensions are checked first, so an extension listed for both types
                    ' imports as a grid; an extension in neither list is skipped but still echoed
                    ' with its time.
                    If GRDFIL.Contains(FILTYP) Then
                        Surfaces.ImportGrid(FILNAM, SURNAM, "")
                    ElseIf TINFIL.Contains(FILTYP) Then
                        Surfaces.ImportTin(FILNAM, SURNAM, "")
                    End If

                    EchoString(ActEdt, "DS> Importing File [" & SURNAM & "] ... " &
                               Now.Subtract(ATTIME).TotalSeconds.ToString("0.0000 Seconds"), True)
                    DotNetSupp.GenSystem.DoEvents()
                Next
                TRA.Commit()
            End Using
        End Using
    End Sub

    '------------------------------------------------------------------------------------------------------------
    ' 15-11-10 Merged MultiSnapshots and MultiRebuild to form MultiCommands (snapshot,unsnap and rebuild)
    '------------------------------------------------------------------------------------------------------------
    Public Sub MultiCommands()										 'DS_SurMulCmd() 15-11-10

        SetCommandHelp(ActEdt, "")
        Dim APPCOM As String = "SurMulCmd"      'Registry Write

        '-------------------------------------------------------------------------
        '1) Initialize Object Selection.  
        '-------------------------------------------------------------------------
        '
        '  (a) Filter out for surfaces only, filtering for both
        '      Tin and Grid surfaces.
        '
        '-------------------------------------------------------------------------
        'Identify TIN and/or Grid Surfaces
        Dim TYP As New List(Of TypedValue)
        ' The comma list in DxfCode.Start matches either entity type, so one selection takes TIN
        ' and grid surfaces together.
        TYP.Add(New TypedValue(DxfCode.Start, "AECC_TIN_SURFACE,AECC_GRID_SURFACE"))
        Dim FLT As New SelectionFilter(TYP.ToArray)

        'Initialize the object selector
        Dim OBJRES As PromptSelectionResult = ActEdt.GetSelection(FLT)
        If OBJRES.Status <> PromptStatus.OK Then Exit Sub

        '-------------------------------------------------------------------------
        '2) Processing Rebuild, Snapshot and Unsnap
        '-------------------------------------------------------------------------
        'Initialize the options selector
        Dim PRIOPT As New PromptKeywordOptions(vbCrLf & "DS> Option")
        PRIOPT.Keywords.Add("Rebuild")
        PRIOPT.Keywords.Add("Snapshot")
        PRIOPT.Keywords.Add("Unsnap")
        ' The last chosen option is offered as the default, with Rebuild on the first run.
        PRIOPT.Keywords.Default = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", APPCOM, "PriOpt", "Rebuild"))
        Dim PRIRES As PromptResult = ActEdt.GetKeywords(PRIOPT)
        If PRIRES.Status <> PromptStatus.OK Then Exit Sub
        ' The choice is saved only after a valid answer.
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", APPCOM, "PriOpt", PRIRES.StringResult)


        ' The ids are copied from the selection so each option can walk them inside its own
        ' transaction.
        Dim OBJIDC As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection(OBJRES.Value.GetObjectIds)

        Select Case PRIRES.StringResult
            Case "Rebuild"
                Using TRA As Transaction = ActDbs.TransactionManager.StartTransaction()
                    For Each SURIDO As ObjectId In OBJIDC
                        ' Rebuild, snapshot and unsnap all change the surface, so it is opened for
                        ' write.
                        Dim CURSUR As Autodesk.Civil.DatabaseServices.Surface = SURIDO.GetObject(OpenMode.ForWrite)
                        CURSUR.Rebuild()
                        ' The snapshot is rebuilt after the surface so it reflects the fresh
                        ' surface data; surfaces without one are only rebuilt.
                        If CURSUR.HasSnapshot Then
                            CURSUR.RebuildSnapshot()
                        End If
                    Next
                    TRA.Commit()
                End Using

            Case "Snapshot"
                Using TRA As Transaction = ActDbs.TransactionManager.StartTransaction()
                    For Each SURIDO As ObjectId In OBJIDC
                        Dim CURSUR As Autodesk.Civil.DatabaseServices.Surface = SURIDO.GetObject(OpenMode.ForWrite)
                        CURSUR.CreateSnapshot()
                    Next
                    TRA.Commit()
                End Using

            Case "Unsnap"
                Using TRA As Transaction = ActDbs.TransactionManager.StartTransaction()
                    For Each SURIDO As ObjectId In OBJIDC
                        Dim CURSUR As Autodesk.Civil.DatabaseServices.Surface = SURIDO.GetObject(OpenMode.ForWrite)
                        CURSUR.RemoveSnapshot()
                    Next
                    TRA.Commit()
                End Using

        End Select
    End Sub

    '------------------------------------------------------------------------------------------------------------
    'http://forums.autodesk.com/t5/NET/C3D-Create-DEM-File-Using-NET/m-p/3372406/highlight/false#M26828
    '------------------------------------------------------------------------------------------------------------
    Public Sub MultiDEM()

        Using DLG As New OpenFileDialog
            DLG.Filter = "All Supported Formats|*.asc;*.adf;*.tif;*.dem|" &
                "ESRI Ascii (*.asc)|*.asc|" &
                "ESRI Binary (*.adf)|*.adf|" &
                "GeoTiff (*.tif)|*.tif|" &
                "USGS DEM (*.dem)|*.dem"
            DLG.Multiselect = True

            If DLG.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

                Dim keywrds As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Import Option:")
                keywrds.Keywords.Add("Combined")
                keywrds.Keywords.Add("Separate")
                Dim keysres As PromptResult = ed.GetKeywords(keywrds)
                ' A cancelled option prompt imports nothing even though files were chosen.
                If keysres.Status = PromptStatus.OK Then
                    Select Case keysres.StringResult
                        Case "Combined"
                            'Use combined approach 
                            'i.e. a single tinsurface with multiple loaded DEM files
                            Dim tinname As String = Guid.NewGuid.ToString
                            Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                            Using tr As Transaction = db.TransactionManager.StartTransaction
                                Dim cdoc As CivilDocument = CivilApplication.ActiveDocument
                                ' The new surface takes the first surface style in the drawing.
                                Dim stylId As ObjectId = cdoc.Styles.SurfaceStyles(0)

                                'Create TIN surface in document and get its Database resident
                                'TinSurface.Create adds it to the drawing's SurfaceCollection
                                ' and sets its properties from the style
                                Dim tinsurfaceid As ObjectId = TinSurface.Create(tinname, stylId)
                                ' Open the surface for write
                                Dim tinsurf As TinSurface = tinsurfaceid.GetObject(OpenMode.ForWrite)
                                'Add DEM files to the new surface
                                For Each filename As String In DLG.FileNames
                                    ed.WriteMessage(vbLf & "Processing: " & filename)
                                    ' Every chosen file is added to the one TIN definition, giving
                                    ' a single surface covering them all.
                                    tinsurf.DEMFilesDefinition.AddDEMFile(filename)
                                    ' Keeps the editor responsive and lets each Processing message
                                    ' show between files.
                                    DotNetSupp.GenSystem.DoEvents()
                                Next
                                tr.Commit()
                            End Using
                        Case "Separate"
                            'Use the separated approach
                            Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                            Using tr As Transaction = db.TransactionManager.StartTransaction
                                For Each filename As String In DLG.FileNames
                                    ed.WriteMessage(vbLf & "Processing: " & filename)
                                    ' Each file becomes its own grid surface created directly from
                                    ' the DEM.
                                    Dim createSur As ObjectId = GridSurface.CreateFromDEM(db, filename)
                                    DotNetSupp.GenSystem.DoEvents()
                                Next
                                tr.Commit()
                            End Using
                    End Select
                End If

            End If
        End Using
    End Sub

End Module  'SurCmdUtils
