' Lets the user export Civil 3D profiles, or polylines drawn inside profile views, as
' station/elevation data, and build a polyline from a profile's drawn lines. ExportFile loops on a
' keyword prompt whose options change the file type, DWG version, extents flag and folder. Each
' change is stored under the "ProExtOpt" registry key and reused on later runs. Proceed gathers
' one point list, name and color per qualifying object into three parallel lists, then writes a
' CSV, DXF or DWG file from them. GenCommands explodes a profile twice in a read-only transaction,
' then adds the collected vertices as one polyline to the active drawing's model space.
Imports System.IO
Imports System.Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenStrings

Module ProCmdUtils

    ''' <summary>
    ''' Exports Alignment Profile(s) to Designated Graphic Format
    ''' </summary>
    Public Sub ExportFile()
        SetCommandHelp(ActEdt, "")
        '
        ' Retrieve Settings
        '
        Dim strKey As String = "ProExtOpt"
        ' Each setting falls back to a default when the registry has no value. On a first run that
        ' is type "dXf", version "2010", no extents and the drawing's folder, and the echo then
        ' reads "Type: [dXf], Version: [2010], Extents: [No]".
        Dim strDwgVer As String = RegGetValue("C3DTools", strKey, "DwgVer", "2010")
        Dim strExtents As String = RegGetValue("C3DTools", strKey, "AddExt", "No")
        Dim strPath As String = RegGetValue("C3DTools", strKey, "FilPth", DwgPath(ActEdt))
        Dim strType As String = RegGetValue("C3DTools", strKey, "FilTyp", "dXf")
        '
        Dim blnEndLo As Boolean = False
        ' The prompt repeats so several settings can be changed in one run. Only Proceed, or a
        ' prompt that returns neither OK nor Keyword (such as Escape), ends the loop.
        Do While Not blnEndLo
            EchoString(ActEdt, "DS> Type: [" & strType & "], Version: [" & strDwgVer & "], Extents: [" & strExtents & "]", True)
            EchoString(ActEdt, "DS> Folder [" & strPath & "]", True)
            Dim pKeyOpts As New PromptKeywordOptions(vbCrLf & "DS> Option:")
            pKeyOpts.Keywords.Add("Extents")
            pKeyOpts.Keywords.Add("Folder")
            pKeyOpts.Keywords.Add("Type")
            pKeyOpts.Keywords.Add("Version")
            pKeyOpts.Keywords.Add("Proceed")
            pKeyOpts.Keywords.Default = "Proceed"
            ' Pressing Enter takes the default Proceed, so a plain Enter goes straight to
            ' selection.
            Dim pKeyRes As PromptResult = ActEdt.GetKeywords(pKeyOpts)
            If pKeyRes.Status = PromptStatus.OK _
            Or pKeyRes.Status = PromptStatus.Keyword Then
                Select Case pKeyRes.StringResult
                    Case "Extents"
                        Dim pKeyOptsXte As New PromptKeywordOptions(vbCrLf & "DS> Extents:")
                        pKeyOptsXte.Keywords.Add("Yes")
                        pKeyOptsXte.Keywords.Add("No")
                        ' The current value is offered as the default, so Enter keeps it. The
                        ' stored text must match a keyword exactly ("Yes" or "No"), because later
                        ' tests compare strExtents with "Yes".
                        pKeyOptsXte.Keywords.Default = strExtents
                        Dim pKeyResXte As PromptResult = ActEdt.GetKeywords(pKeyOptsXte)
                        If pKeyResXte.Status = PromptStatus.OK _
                        Or pKeyResXte.Status = PromptStatus.Keyword Then
                            strExtents = pKeyResXte.StringResult
                            RegPutValue("C3DTools", strKey, "AddExt", strExtents)
                        End If
                    Case "Folder"
                        ' Picking a folder is stored at once under "FilPth". Cancelling the dialog
                        ' leaves the path unchanged.
                        Using pFldDlg As New System.Windows.Forms.FolderBrowserDialog
                            pFldDlg.Description = "Select Output Folder"
                            pFldDlg.ShowNewFolderButton = False
                            pFldDlg.SelectedPath = strPath
                            Dim iDlgResult As System.Windows.Forms.DialogResult = pFldDlg.ShowDialog
                            If iDlgResult = Windows.Forms.DialogResult.OK Then
                                strPath = pFldDlg.SelectedPath
                                RegPutValue("C3DTools", strKey, "FilPth", strPath)
                            End If
                        End Using
                    Case "Type"
                        Dim pKeyOptsTyp As New PromptKeywordOptions(vbCrLf & "DS> Format:")
                        pKeyOptsTyp.Keywords.Add("Csv")
                        pKeyOptsTyp.Keywords.Add("dXf")
                        pKeyOptsTyp.Keywords.Add("dWg")
                        ' The chosen keyword text ("Csv", "dXf" or "dWg") is kept as typed. It
                        ' drives both the file filter extension (lower-cased) and the Select Case
                        ' that picks the writer, so the casing here must match those cases.
                        pKeyOptsTyp.Keywords.Default = strType
                        Dim pKeyResTyp As PromptResult = ActEdt.GetKeywords(pKeyOptsTyp)
                        If pKeyResTyp.Status = PromptStatus.OK _
                        Or pKeyResTyp.Status = PromptStatus.Keyword Then
                            strType = pKeyResTyp.StringResult
                            RegPutValue("C3DTools", strKey, "FilTyp", strType)
                        End If
                    Case "Version"
                        Dim pKeyOptsVer As New PromptKeywordOptions(vbCrLf & "DS> Version:")
                        pKeyOptsVer.Keywords.Add("2000")
                        pKeyOptsVer.Keywords.Add("2004")
                        pKeyOptsVer.Keywords.Add("2007")
                        pKeyOptsVer.Keywords.Add("2010")
                        pKeyOptsVer.Keywords.Add("2013")
                        pKeyOptsVer.Keywords.Add("2018")
                        ' The default comes from a separate "VerOpt" value and falls back to the
                        ' current version when that value is absent. A choice made here is written
                        ' to "DwgVer", not to "VerOpt".
                        pKeyOptsVer.Keywords.Default = RegGetValue("C3DTools", strKey, "VerOpt", strDwgVer)
                        Dim pKeyResVer As PromptResult = ActEdt.GetKeywords(pKeyOptsVer)
                        If pKeyResVer.Status = PromptStatus.OK _
                        Or pKeyResVer.Status = PromptStatus.Keyword Then
                            strDwgVer = pKeyResVer.StringResult
                            RegPutValue("C3DTools", strKey, "DwgVer", strDwgVer)
                        End If
                    Case "Proceed"
                        ActEdt.WriteMessage(vbLf & "DS> Select Profile Objects to Export ...")
                        Dim aTypes As New List(Of TypedValue)
                        ' DXF code 0 with a comma list matches either object type, so one
                        ' selection can mix profiles and lightweight polylines.
                        aTypes.Add(New TypedValue(0, "AECC_PROFILE,LWPOLYLINE"))
                        Dim pFilter As New SelectionFilter(aTypes.ToArray)
                        Dim pSelRes As PromptSelectionResult = ActEdt.GetSelection(pFilter)
                        If pSelRes.Status = PromptStatus.OK Then
                            Using pFileDlg As New System.Windows.Forms.SaveFileDialog
                                ' With type "dXf" the filter becomes "Output File (*.dxf)|*.dxf".
                                pFileDlg.Filter = "Output File (*." & strType.ToLower & ")|*." & strType.ToLower & ""
                                pFileDlg.Title = "Designate Output File"
                                pFileDlg.InitialDirectory = DwgPath(ActEdt)
                                Dim iDlgResult As System.Windows.Forms.DialogResult = pFileDlg.ShowDialog
                                If iDlgResult = Windows.Forms.DialogResult.OK Then
                                    ' These three lists grow together, one entry each per accepted
                                    ' object, so index i in each refers to the same object. The
                                    ' DXF/DWG writer relies on this when it reads names and colors
                                    ' by the point-list counter.
                                    Dim aPrfNam As New List(Of String)
                                    Dim aPrfClr As New List(Of Integer)
                                    Dim aPrfPts As New List(Of List(Of Point2d))
                                    ' The transaction only reads the selected objects and the
                                    ' profile views. Output goes to a separate database or to a
                                    ' text file.
                                    Using pTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                                        ' This box collects profile view extents across all
                                        ' selected profiles and is shared by every file write in
                                        ' the loop.
                                        Dim dExtXYZ As New Extents3d
                                        For Each iObjId As ObjectId In pSelRes.Value.GetObjectIds
                                            Dim dMinElv As Double = 0.0
                                            Dim blnCloPly As Boolean = False
                                            Dim pPt2ds As New List(Of Point2d)
                                            ' A profile's points are its PVIs taken as (station,
                                            ' elevation) in collection order. The list is stored
                                            ' before the point count is checked below.
                                            If iObjId.ObjectClass.DxfName = "AECC_PROFILE" Then
                                                Dim pProfil As Autodesk.Civil.DatabaseServices.Profile = iObjId.GetObject(OpenMode.ForRead)
                                                Dim pPVICol As Autodesk.Civil.DatabaseServices.ProfilePVICollection = pProfil.PVIs
                                                For Each iPrPVI As Autodesk.Civil.DatabaseServices.ProfilePVI In pPVICol
                                                    pPt2ds.Add(New Point2d(iPrPVI.Station, iPrPVI.Elevation))
                                                Next
                                                aPrfPts.Add(pPt2ds)
                                                ' Only the first profile view of the profile's
                                                ' alignment is used, for the extents box and the
                                                ' minimum elevation.
                                                Dim pAlignmnt As Autodesk.Civil.DatabaseServices.Alignment = pProfil.AlignmentId.GetObject(OpenMode.ForRead)
                                                If pAlignmnt.GetProfileViewIds().Count > 0 Then
                                                    Dim pProfVw As Autodesk.Civil.DatabaseServices.ProfileView = pAlignmnt.GetProfileViewIds()(0).GetObject(OpenMode.ForRead)
                                                    If strExtents = "Yes" Then
                                                        ' With a view from station 0 to 500 and elevations
                                                        ' 90 to 120, this adds (0,90) and (500,120), and the
                                                        ' box grows to cover them.
                                                        dExtXYZ.AddPoint(New Point3d(pProfVw.StationStart, pProfVw.ElevationMin, 0))
                                                        dExtXYZ.AddPoint(New Point3d(pProfVw.StationEnd, pProfVw.ElevationMax, 0))
                                                    End If
                                                    dMinElv = pProfVw.ElevationMin
                                                End If
                                                aPrfNam.Add(pProfil.Name)
                                                aPrfClr.Add(pProfil.ColorIndex)
                                            ElseIf iObjId.ObjectClass.DxfName = "LWPOLYLINE" Then
                                                ' A polyline has no station data of its own. Its
                                                ' vertices are mapped through a profile view found
                                                ' by searching the whole drawing.
                                                Dim pLWPline As Polyline = iObjId.GetObject(OpenMode.ForRead)
                                                blnCloPly = pLWPline.Closed
                                                Dim aTPView As New List(Of TypedValue)
                                                aTPView.Add(New TypedValue(0, "AECC_PROFILE_VIEW"))
                                                Dim pFltProf As New SelectionFilter(aTPView.ToArray)
                                                ' This runs once per selected polyline, so each one
                                                ' repeats a drawing-wide search for profile views.
                                                Dim pSelProf As PromptSelectionResult = ActEdt.SelectAll(pFltProf)
                                                If pSelProf.Status = PromptStatus.OK Then
                                                    ' The first profile view found in the drawing that
                                                    ' encloses this polyline is used to map it.
                                                    Dim pProfVw As Autodesk.Civil.DatabaseServices.ProfileView = Nothing
                                                    For Each iVwId As ObjectId In pSelProf.Value.GetObjectIds()
                                                        Dim pVwTst As Autodesk.Civil.DatabaseServices.ProfileView = iVwId.GetObject(OpenMode.ForRead)
                                                        If SupExtExtents3d.Encloses(pVwTst.GeometricExtents, pLWPline.GeometricExtents, False) Then
                                                            pProfVw = pVwTst
                                                            Exit For
                                                        End If
                                                    Next
                                                    ' The polyline's vertices are converted only when
                                                    ' a view encloses it. Otherwise no points are
                                                    ' recorded and the object is reported below.
                                                    If pProfVw IsNot Nothing Then
                                                        ' Each vertex is converted from drawing XY to
                                                        ' station and elevation. Vertices the view cannot
                                                        ' convert are skipped, so the recorded list may have
                                                        ' fewer points than the polyline.
                                                        For iVrt As Integer = 0 To pLWPline.NumberOfVertices - 1
                                                            Dim pPtVrt As Point2d = pLWPline.GetPoint2dAt(iVrt)
                                                            Dim dStaVrt As Double = Double.MinValue
                                                            Dim dElvVrt As Double = Double.MinValue
                                                            Dim bStatus As Boolean = pProfVw.FindStationAndElevationAtXY(pPtVrt.X, pPtVrt.Y, dStaVrt, dElvVrt)
                                                            If bStatus Then
                                                                pPt2ds.Add(New Point2d(dStaVrt, dElvVrt))
                                                            End If
                                                        Next
                                                        aPrfPts.Add(pPt2ds)
                                                        dMinElv = pProfVw.ElevationMin
                                                        ' A polyline has no name, so its handle in
                                                        ' hexadecimal is used. A handle value of 679 gives
                                                        ' "2A7", which later becomes its layer name.
                                                        aPrfNam.Add(iObjId.Handle.Value.ToString("X"))
                                                        aPrfClr.Add(pLWPline.ColorIndex)
                                                    End If
                                                End If
                                            End If
                                            ' Objects that yield fewer than two points are reported
                                            ' as having no profile points and add nothing to the
                                            ' file.
                                            If pPt2ds.Count >= 2 Then
                                                ' The output file is written inside the per-object
                                                ' loop. Each object with at least two points
                                                ' triggers a full rewrite from all lists gathered up
                                                ' to that object, so the file from the last such
                                                ' object is what remains.
                                                Select Case strType
                                                    Case "Csv"
                                                        ' The file is overwritten (append is False) on each
                                                        ' qualifying object and holds every point list
                                                        ' gathered so far. Values use the invariant number
                                                        ' format.
                                                        Using pFleSW As New StreamWriter(pFileDlg.FileName, False, Encoding.Default)
                                                            pFleSW.WriteLine("Station,Elevation")
                                                            For Each aPntList As List(Of Point2d) In aPrfPts
                                                                For Each pPt2d As Point2d In aPntList
                                                                    ' A station of 150.5 and an elevation of 102.25 are
                                                                    ' written as "150.5,102.25" even where the local
                                                                    ' decimal mark is a comma. Lists follow one another
                                                                    ' with no separator between objects.
                                                                    pFleSW.WriteLine(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},{1}", pPt2d.X, pPt2d.Y))
                                                                Next
                                                            Next
                                                            pFleSW.Close()
                                                        End Using
                                                    Case "dXf", "dWg"
                                                        ' A new empty database built with default drawing
                                                        ' content receives one polyline per gathered point
                                                        ' list, then is saved as DXF or DWG.
                                                        Using pDbase As New Database(True, False)
                                                            Using pTransNew As Transaction = pDbase.TransactionManager.StartTransaction
                                                                Dim pModSpc As BlockTableRecord = ModelSpace(pDbase, OpenMode.ForWrite)
                                                                Dim iCnt As Integer = 0
                                                                For Each aPntList As List(Of Point2d) In aPrfPts
                                                                    Dim pPline As New Polyline
                                                                    ' Each list gets its own layer, named from its
                                                                    ' profile name or handle after StripSpecial and
                                                                    ' colored with the source object's color index.
                                                                    ' Vertices are straight segments with bulge 0.
                                                                    pPline.LayerId = LayerAdd(pDbase, StripSpecial(aPrfNam(iCnt), ""), aPrfClr(iCnt))
                                                                    For iVrt As Integer = 0 To aPntList.Count - 1
                                                                        pPline.AddVertexAt(iVrt, aPntList(iVrt), 0, 0, 0)
                                                                    Next
                                                                    pModSpc.AppendEntity(pPline)
                                                                    pTransNew.AddNewlyCreatedDBObject(pPline, True)
                                                                    iCnt += 1
                                                                Next
                                                                ' dExtXYZ holds the view extents of the profiles
                                                                ' selected so far. It gets points only for a profile
                                                                ' when Extents is Yes.
                                                                If strExtents = "Yes" AndAlso SupExtExtents3d.IsValid(dExtXYZ) Then
                                                                    ' The four lines trace the extents box as a
                                                                    ' rectangle: left edge, top, right, then bottom. For
                                                                    ' the box (0,90)-(500,120) they run (0,90)-(0,120),
                                                                    ' (0,120)-(500,120), (500,120)-(500,90) and
                                                                    ' (500,90)-(0,90).
                                                                    Dim pLineA As New Line(New Point3d(dExtXYZ.MinPoint.X, dExtXYZ.MinPoint.Y, 0), New Point3d(dExtXYZ.MinPoint.X, dExtXYZ.MaxPoint.Y, 0))
                                                                    pModSpc.AppendEntity(pLineA)
                                                                    pTransNew.AddNewlyCreatedDBObject(pLineA, True)
                                                                    Dim pLineB As New Line(New Point3d(dExtXYZ.MinPoint.X, dExtXYZ.MaxPoint.Y, 0), New Point3d(dExtXYZ.MaxPoint.X, dExtXYZ.MaxPoint.Y, 0))
                                                                    pModSpc.AppendEntity(pLineB)
                                                                    pTransNew.AddNewlyCreatedDBObject(pLineB, True)
                                                                    Dim pLineC As New Line(New Point3d(dExtXYZ.MaxPoint.X, dExtXYZ.MaxPoint.Y, 0), New Point3d(dExtXYZ.MaxPoint.X, dExtXYZ.MinPoint.Y, 0))
                                                                    pModSpc.AppendEntity(pLineC)
                                                                    pTransNew.AddNewlyCreatedDBObject(pLineC, True)
                                                                    Dim pLineD As New Line(New Point3d(dExtXYZ.MaxPoint.X, dExtXYZ.MinPoint.Y, 0), New Point3d(dExtXYZ.MinPoint.X, dExtXYZ.MinPoint.Y, 0))
                                                                    pModSpc.AppendEntity(pLineD)
                                                                    pTransNew.AddNewlyCreatedDBObject(pLineD, True)
                                                                End If
                                                                ' The commit must come before DxfOut or SaveAs, so
                                                                ' the new entities are part of the database that
                                                                ' gets written.
                                                                pTransNew.Commit()
                                                            End Using
                                                            If strType = "dXf" Then
                                                                ' The value 16 is the decimal precision passed to
                                                                ' DxfOut. The DWG version keyword is converted to a
                                                                ' save format by DwgVersEnum.
                                                                pDbase.DxfOut(pFileDlg.FileName, 16, DwgVersEnum(strDwgVer))
                                                            ElseIf strType = "dWg" Then
                                                                ' Zooming is done only for DWG output, before the
                                                                ' save.
                                                                ZoomExtents(pDbase)
                                                                pDbase.SaveAs(pFileDlg.FileName, DwgVersEnum(strDwgVer))
                                                            End If
                                                        End Using
                                                End Select
                                            Else
                                                ' This is reached for a profile with fewer than two
                                                ' PVIs, or for a polyline that lies in no enclosing
                                                ' view or keeps fewer than two converted vertices.
                                                EchoString(ActEdt, "DS> Object (" & AsString(iObjId) & ") No Profile Points Found !!!", True)
                                            End If
                                        Next
                                        ' The commit closes the read transaction once every
                                        ' selected object has been processed.
                                        pTrans.Commit()
                                    End Using
                                End If
                            End Using
                        End If
                        ' Proceed always ends the loop, whether selection or the file dialog
                        ' succeeded or was cancelled.
                        blnEndLo = True
                End Select
            Else
                blnEndLo = True
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Creates a polyline from the line geometry of a selected profile
    ''' </summary>
    Public Sub GenCommands()
        SetCommandHelp(ActEdt, "")
        '
        ' Retrieve Settings
        '
        Dim strKey As String = "ProGenCmd"
        '
        Dim pEntOpts As New PromptEntityOptions(vbLf & "Select Profile:")
        ' Only Profile objects and their subclasses can be picked. Anything else shows this
        ' message and prompts again.
        pEntOpts.SetRejectMessage(vbLf & "Invalid Object Selected")
        pEntOpts.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.Profile), True)
        Dim pEntRes As PromptEntityResult = ActEdt.GetEntity(pEntOpts)
        If pEntRes.Status = PromptStatus.OK Then
            ' The list keeps the first line's start point, then each line's end point. Its points
            ' follow the order in which the exploded lines come back.
            Dim lstVrts As New List(Of Vertex3d)
            Using pTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim pProfil As Autodesk.Civil.DatabaseServices.Profile = pEntRes.ObjectId.GetObject(OpenMode.ForRead)
                Dim pDBOCol As New DBObjectCollection
                ' The first exploded object is used as a BlockReference, and the rest are disposed
                ' at once because they are not added to any database.
                pProfil.Explode(pDBOCol)
                Dim pBltRef As BlockReference = pDBOCol(0)
                For iObj As Integer = 1 To pDBOCol.Count - 1
                    pDBOCol(iObj).Dispose()
                Next
                Using pBltRef
                    pDBOCol = New DBObjectCollection
                    ' A second explode turns the block reference into its drawn entities. Only
                    ' Line entities add vertices, and other entities are skipped.
                    pBltRef.Explode(pDBOCol)
                    For Each pEnt As Entity In pDBOCol
                        If TypeOf pEnt Is Line Then
                            Dim pLine As Line = pEnt
                            ' Only the first line contributes its start point. Each later line is
                            ' assumed to begin where the previous one ended, so it adds only its
                            ' end point.
                            If lstVrts.Count = 0 Then
                                Dim pVrtBeg As New Vertex3d
                                pVrtBeg.Point = pLine.StartPoint
                                lstVrts.Add(pVrtBeg)
                            End If
                            Dim pVrtEnd As New Vertex3d
                            pVrtEnd.Point = pLine.EndPoint
                            lstVrts.Add(pVrtEnd)
                        End If
                    Next
                    ' Exploded entities are never added to the database, so each one is disposed
                    ' here.
                    For Each pObj As DBObject In pDBOCol
                        pObj.Dispose()
                    Next
                End Using
                ' The transaction is aborted because nothing was changed; the vertices were copied
                ' out as points first.
                pTrans.Abort()
            End Using
            '
            Using pTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                ' A second transaction opens model space for writing and adds the new polyline
                ' built from the collected points.
                With pTrans
                    Dim pModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    Using pPline As New Polyline(lstVrts.Count)
                        With pPline
                            .SetDatabaseDefaults()
                            For iVrt As Integer = 0 To lstVrts.Count - 1
                                ' Each point is reduced to 2D with To2D, and the bulge stored on
                                ' the vertex is passed through unchanged.
                                pPline.AddVertexAt(iVrt, To2D(lstVrts(iVrt).Point), lstVrts(iVrt).Bulge, 0, 0)
                            Next
                            pModSpc.AppendEntity(pPline)
                            pTrans.AddNewlyCreatedDBObject(pPline, True)
                        End With
                    End Using
                    ' The commit makes the new polyline part of the drawing.
                    pTrans.Commit()
                End With
            End Using
        End If
    End Sub

End Module
