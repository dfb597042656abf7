' Provides two Civil 3D commands that turn profiles into plain geometry. ExportFile reads its
' export settings from the "ProExtOpt" registry node and keeps them in local strings. A keyword
' loop lets the user change and save those settings. On Proceed it converts each selected profile
' or lightweight polyline into a list of station/elevation points, then writes them to a CSV file
' or to a new DXF/DWG database. GenCommands explodes one chosen profile twice, collects the
' endpoints of the resulting lines, and rebuilds them as a single polyline in model space.
Imports System.IO
Imports System.Text
Imports System.Globalization
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports Autodesk.Civil.DatabaseServices
Module ProCmdUtils
  ''' <summary>
  ''' Reads four settings, each with a fallback (the drawing's folder, dXf, 2010, No), then loops on
  ''' a keyword menu. Extents, Folder, Type and Version each change one setting, save it at once and
  ''' show the menu again. Proceed runs the export and ends the loop. A cancelled or failed menu
  ''' prompt also ends it.
  ''' </summary>
  Public Sub ExportFile()
    SetCommandHelp(ActEdt(), "")
    Dim sNod As String = "ProExtOpt"
    Dim sFilPth As String = GenRegistry.RegGetValue("C3DTools", sNod, "FilPth", DwgPath(ActEdt))
    Dim sFilTyp As String = GenRegistry.RegGetValue("C3DTools", sNod, "FilTyp", "dXf")
    Dim sDwgVer As String = GenRegistry.RegGetValue("C3DTools", sNod, "DwgVer", "2010")
    Dim sAddExt As String = GenRegistry.RegGetValue("C3DTools", sNod, "AddExt", "No")
    Dim bDonRpt As Boolean = False
    Do Until bDonRpt = True
      EchoString(ActEdt(), "DS> Type: [" & sFilTyp & "], Version: [" & sDwgVer & "], Extents: [" & sAddExt & "]", True)
      EchoString(ActEdt(), "DS> Folder [" & sFilPth & "]", True)
      Dim oPrtKwdOpts As New PromptKeywordOptions(vbCrLf & "DS> Option:")
      oPrtKwdOpts.Keywords.Add("Extents")
      oPrtKwdOpts.Keywords.Add("Folder")
      oPrtKwdOpts.Keywords.Add("Type")
      oPrtKwdOpts.Keywords.Add("Version")
      oPrtKwdOpts.Keywords.Add("Proceed")
      ' With Proceed as the default, pressing Enter at the menu goes straight to the export.
      oPrtKwdOpts.Keywords.Default = "Proceed"
      Dim oPrtRes As PromptResult = ActEdt.GetKeywords(oPrtKwdOpts)
      ' Accepting the default with Enter returns status OK rather than Keyword, so both count as a
      ' choice. Esc or an error drops to the Else branch and leaves the loop.
      If oPrtRes.Status = PromptStatus.OK Or oPrtRes.Status = PromptStatus.Keyword Then
        Select Case oPrtRes.StringResult
          Case "Extents"
            Dim oPrtKeyOpts As New PromptKeywordOptions(vbCrLf & "DS> Extents:")
            oPrtKeyOpts.Keywords.Add("Yes")
            oPrtKeyOpts.Keywords.Add("No")
            oPrtKeyOpts.Keywords.Default = sAddExt
            Dim oPrtRes2 As PromptResult = ActEdt.GetKeywords(oPrtKeyOpts)
            If oPrtRes2.Status = PromptStatus.OK Or oPrtRes2.Status = PromptStatus.Keyword Then
              sAddExt = oPrtRes2.StringResult
              GenRegistry.RegPutValue("C3DTools", sNod, "AddExt", sAddExt)
            End If
          Case "Folder"
            ' Cancelling the dialog leaves the stored folder unchanged, and nothing is written to
            ' the registry.
            Using oDlg As New FolderBrowserDialog()
              oDlg.Description = "Select Output Folder"
              oDlg.ShowNewFolderButton = False
              oDlg.SelectedPath = sFilPth
              Dim eRes As DialogResult = oDlg.ShowDialog
              If eRes = DialogResult.OK Then
                sFilPth = oDlg.SelectedPath
                GenRegistry.RegPutValue("C3DTools", sNod, "FilPth", sFilPth)
              End If
            End Using
          Case "Type"
            Dim oPrtKeyOpts As New PromptKeywordOptions(vbCrLf & "DS> Format:")
            oPrtKeyOpts.Keywords.Add("Csv")
            oPrtKeyOpts.Keywords.Add("dXf")
            oPrtKeyOpts.Keywords.Add("dWg")
            ' This default is the current type, which is read from and saved under "FilTyp".
            oPrtKeyOpts.Keywords.Default = sFilTyp
            Dim oPrtRes2 As PromptResult = ActEdt.GetKeywords(oPrtKeyOpts)
            If oPrtRes2.Status = PromptStatus.OK Or oPrtRes2.Status = PromptStatus.Keyword Then
              sFilTyp = oPrtRes2.StringResult
              GenRegistry.RegPutValue("C3DTools", sNod, "FilTyp", sFilTyp)
            End If
          Case "Version"
            Dim oPrtKeyOpts As New PromptKeywordOptions(vbCrLf & "DS> Version:")
            oPrtKeyOpts.Keywords.Add("2000")
            oPrtKeyOpts.Keywords.Add("2004")
            oPrtKeyOpts.Keywords.Add("2007")
            oPrtKeyOpts.Keywords.Add("2010")
            oPrtKeyOpts.Keywords.Add("2013")
            oPrtKeyOpts.Keywords.Add("2018")
            oPrtKeyOpts.Keywords.Default = GenRegistry.RegGetValue("C3DTools", sNod, "VerOpt", sDwgVer)
            Dim oPrtRes2 As PromptResult = ActEdt.GetKeywords(oPrtKeyOpts)
            If oPrtRes2.Status = PromptStatus.OK Or oPrtRes2.Status = PromptStatus.Keyword Then
              sDwgVer = oPrtRes2.StringResult
              GenRegistry.RegPutValue("C3DTools", sNod, "DwgVer", sDwgVer)
            End If
          Case "Proceed"
            ActEdt.WriteMessage(vbLf & "DS> Select Profile Objects to Export ...")
            Dim oRbs As New List(Of TypedValue)
            ' A DXF start-code filter with a comma-separated list lets one selection take both
            ' profiles and lightweight polylines; other entities are excluded.
            oRbs.Add(New TypedValue(DxfCode.Start, "AECC_PROFILE,LWPOLYLINE"))
            Dim oSsf As New SelectionFilter(oRbs.ToArray())
            Dim oSsr As PromptSelectionResult = ActEdt.GetSelection(oSsf)
            If oSsr.Status = PromptStatus.OK Then
              Using oDlg As SaveFileDialog = New SaveFileDialog()
                ' The filter comes from the chosen type, so "Csv" gives "Output File
                ' (*.csv)|*.csv".
                oDlg.Filter = "Output File (*." & sFilTyp.ToLower & ")|*." & sFilTyp.ToLower & ""
                oDlg.Title = "Designate Output File"
                oDlg.InitialDirectory = DwgPath(ActEdt)
                If oDlg.ShowDialog() = DialogResult.OK Then
                  ' These three lists run in parallel: entry i of the names and colours belongs to
                  ' point list i. Each branch below adds to all three together or to none, and the
                  ' DXF/DWG writer depends on this through iLoc.
                  Dim oPrfNam As New List(Of String)
                  Dim oPrfClr As New List(Of Integer)
                  Dim oPrfPts As New List(Of List(Of Point2d))
                  Using oTrs As Transaction = ActDbs.TransactionManager.StartTransaction
                    ' The frame box gathers the profile objects selected so far. A polyline adds
                    ' nothing to it, and while it is empty the validity check below skips the frame.
                    Dim oExtMin As New Extents3d()
                    For Each oPrfId As ObjectId In oSsr.Value.GetObjectIds
                      Dim dProMin As Double = 0.0
                      Dim bIsCls As Boolean = False
                      Dim oAlnPts As New List(Of Point2d)
                      If oPrfId.ObjectClass.DxfName = "AECC_PROFILE" Then
                        Dim oPrf As Profile = oPrfId.GetObject(OpenMode.ForRead)
                        Dim oPvis As ProfilePVICollection = oPrf.PVIs
                        ' Only PVI stations and elevations are taken, so vertical curves appear
                        ' only as their intersection points.
                        For Each oPvi As ProfilePVI In oPvis
                          oAlnPts.Add(New Point2d(oPvi.Station, oPvi.Elevation))
                        Next
                        oPrfPts.Add(oAlnPts)

                        Dim oAlnRbs As Alignment = CType(oPrf.AlignmentId.GetObject(OpenMode.ForRead), Alignment)
                        Dim oVewIds As ObjectIdCollection = oAlnRbs.GetProfileViewIds()
                        ' Only the alignment's first profile view is used. With no view, the
                        ' profile adds nothing to the frame box.
                        If oVewIds.Count > 0 Then
                          Dim oPrfVew As ProfileView = CType(oVewIds(0).GetObject(OpenMode.ForRead), ProfileView)
                          If sAddExt = "Yes" Then
                            ' For a view spanning stations 0 to 500 and elevations 100 to 140, the
                            ' corners added are (0,100) and (500,140).
                            oExtMin.AddPoint(New Point3d(oPrfVew.StationStart, oPrfVew.ElevationMin, 0.0))
                            oExtMin.AddPoint(New Point3d(oPrfVew.StationEnd, oPrfVew.ElevationMax, 0.0))
                          End If
                          dProMin = oPrfVew.ElevationMin
                        End If
                        oPrfNam.Add(oPrf.Name)
                        oPrfClr.Add(oPrf.ColorIndex)
                      ElseIf oPrfId.ObjectClass.DxfName = "LWPOLYLINE" Then
                        Dim oPln As Polyline = oPrfId.GetObject(OpenMode.ForRead)
                        bIsCls = oPln.Closed

                        Dim oRbs2 As New List(Of TypedValue)
                        oRbs2.Add(New TypedValue(DxfCode.Start, "AECC_PROFILE_VIEW"))
                        Dim oSsf2 As New SelectionFilter(oRbs2.ToArray())
                        ' A polyline is mapped through the first profile view found in the
                        ' drawing whose extents enclose the polyline's.
                        Dim oSsr2 As PromptSelectionResult = ActEdt.SelectAll(oSsf2)
                        If oSsr2.Status = PromptStatus.OK Then
                          Dim oPrfVew As ProfileView = Nothing
                          For Each oVewId As ObjectId In oSsr2.Value.GetObjectIds()
                            Dim oVewTst As ProfileView = oVewId.GetObject(OpenMode.ForRead)
                            If SupExtExtents3d.Encloses(oVewTst.GeometricExtents, oPln.GeometricExtents, False) Then
                              oPrfVew = oVewTst
                              Exit For
                            End If
                          Next
                          ' With no enclosing view, nothing is added to any list and the object is
                          ' reported below as having no points.
                          If oPrfVew IsNot Nothing Then
                            ' Each vertex is converted from drawing X/Y to station/elevation
                            ' through the matched view. A vertex for which the lookup returns
                            ' False is dropped, so the list can be shorter than the vertex count.
                            ' Bulges are ignored.
                            For i As Integer = 0 To oPln.NumberOfVertices - 1
                              Dim oPt2d As Point2d = oPln.GetPoint2dAt(i)
                              Dim dStn As Double = Double.MinValue
                              Dim dElv As Double = Double.MinValue
                              If oPrfVew.FindStationAndElevationAtXY(oPt2d.X, oPt2d.Y, dStn, dElv) = True Then
                                oAlnPts.Add(New Point2d(dStn, dElv))
                              End If
                            Next
                            oPrfPts.Add(oAlnPts)
                            dProMin = oPrfVew.ElevationMin
                            ' The handle in hexadecimal serves as the name, for example handle
                            ' 0x2A3 gives "2A3", which later becomes the layer name.
                            oPrfNam.Add(oPrfId.Handle.Value.ToString("X"))
                            oPrfClr.Add(oPln.ColorIndex)
                          End If
                        End If
                      End If
                      ' The whole output file is rewritten each time an object passes this check,
                      ' from every point list gathered so far, so the last write holds all
                      ' collected objects. Objects with fewer than two points are reported
                      ' instead of written.
                      If oAlnPts.Count >= 2 Then
                        Select Case sFilTyp
                          Case "Csv"
                            ' The file is opened to overwrite. It gets one header line and then
                            ' the points of every list back to back, with no break between
                            ' objects. Invariant culture keeps '.' as the decimal separator, so
                            ' the comma stays the only field separator.
                            Using oWrt As StreamWriter = New StreamWriter(oDlg.FileName, False, System.Text.Encoding.Default)
                              oWrt.WriteLine("Station,Elevation")
                              For Each lPnts As List(Of Point2d) In oPrfPts
                                For Each oPnt As Point2d In lPnts
                                  oWrt.WriteLine(String.Format(CultureInfo.InvariantCulture, "{0},{1}", oPnt.X, oPnt.Y))
                                Next
                              Next
                              oWrt.Close()
                            End Using
                          Case "dXf", "dWg"
                            ' The database is built with default drawing contents, so a model
                            ' space exists for the new entities.
                            Using oNewDbs As New Database(True, False)
                            Using oNewTrs As Transaction = oNewDbs.TransactionManager.StartTransaction()
                              Dim oBlkTbr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = ModelSpace(oNewDbs, OpenMode.ForWrite)
                              Dim iLoc As Integer = 0
                              For Each oPrfPts2 As List(Of Point2d) In oPrfPts
                                Dim oPlyNew As New Polyline()
                                ' Each exported object gets its own layer, named by the stripped
                                ' name and coloured with the source object's colour index.
                                oPlyNew.LayerId = LayerAdd(oNewDbs, GenStrings.StripSpecial(oPrfNam(iLoc), ""), oPrfClr(iLoc))
                                For j As Integer = 0 To oPrfPts2.Count - 1
                                  ' Zero bulge and widths make every segment a straight, thin line
                                  ' between consecutive points.
                                  oPlyNew.AddVertexAt(j, oPrfPts2(j), 0.0, 0.0, 0.0)
                                Next
                                oBlkTbr.AppendEntity(oPlyNew)
                                oNewTrs.AddNewlyCreatedDBObject(oPlyNew, True)
                                iLoc += 1
                              Next
                              If sAddExt = "Yes" Then
                                ' Drawing the frame needs both the Yes setting and at least one
                                ' profile view having been added to the box.
                                If SupExtExtents3d.IsValid(oExtMin) Then
                                  ' The four lines trace the box clockwise from the minimum
                                  ' corner. With stations 0–500 and elevations 100–140 they run
                                  ' (0,100)-(0,140), (0,140)-(500,140), (500,140)-(500,100) and
                                  ' (500,100)-(0,100).
                                  Dim oLin As New Line(New Point3d(oExtMin.MinPoint.X, oExtMin.MinPoint.Y, 0.0), New Point3d(oExtMin.MinPoint.X, oExtMin.MaxPoint.Y, 0.0))
                                  oBlkTbr.AppendEntity(oLin)
                                  oNewTrs.AddNewlyCreatedDBObject(oLin, True)
                                  Dim oLin2 As New Line(New Point3d(oExtMin.MinPoint.X, oExtMin.MaxPoint.Y, 0.0), New Point3d(oExtMin.MaxPoint.X, oExtMin.MaxPoint.Y, 0.0))
                                  oBlkTbr.AppendEntity(oLin2)
                                  oNewTrs.AddNewlyCreatedDBObject(oLin2, True)
                                  Dim oLin3 As New Line(New Point3d(oExtMin.MaxPoint.X, oExtMin.MaxPoint.Y, 0.0), New Point3d(oExtMin.MaxPoint.X, oExtMin.MinPoint.Y, 0.0))
                                  oBlkTbr.AppendEntity(oLin3)
                                  oNewTrs.AddNewlyCreatedDBObject(oLin3, True)
                                  Dim oLin4 As New Line(New Point3d(oExtMin.MaxPoint.X, oExtMin.MinPoint.Y, 0.0), New Point3d(oExtMin.MinPoint.X, oExtMin.MinPoint.Y, 0.0))
                                  oBlkTbr.AppendEntity(oLin4)
                                  oNewTrs.AddNewlyCreatedDBObject(oLin4, True)
                                End If
                              End If
                              ' The transaction is committed and ended before the database is
                              ' written out, so the saved file contains the new entities.
                              oNewTrs.Commit()
                            End Using
                            If sFilTyp = "dXf" Then
                              ' The DXF is written with 16 decimal places of precision, in the
                              ' release chosen by the Version setting.
                              oNewDbs.DxfOut(oDlg.FileName, 16, DwgVersEnum(sDwgVer))
                            ElseIf sFilTyp = "dWg" Then
                              SupExtDatabase.ZoomExtents(oNewDbs)
                              oNewDbs.SaveAs(oDlg.FileName, DwgVersEnum(sDwgVer))
                            End If
                            End Using
                        End Select
                      Else
                        EchoString(ActEdt(), "DS> Object (" & oPrfId.AsString() & ") No Profile Points Found !!!", True)
                      End If
                    Next
                    ' The source objects were only opened for reading, so this commit changes
                    ' nothing in the drawing; it only ends the transaction.
                    oTrs.Commit()
                  End Using
                End If
              End Using
            End If
            ' The loop ends after Proceed even if the selection or save dialog was cancelled, so
            ' the user must restart the command to try again.
            bDonRpt = True
          Case Else

        End Select
      Else
        bDonRpt = True
        Exit Do
      End If
    Loop
  End Sub
  ''' <summary>
  ''' Prompts for exactly one Profile entity and collects vertices from its exploded geometry inside
  ''' a transaction that is then aborted. A second transaction adds the new polyline to the active
  ''' drawing's model space.
  ''' </summary>
  Public Sub GenCommands()
    SetCommandHelp(ActEdt(), "")
    Dim sNod As String = "ProGenCmd"
    Dim oEntOpt As New PromptEntityOptions(vbLf & "Select Profile:")
    oEntOpt.SetRejectMessage(vbLf & "Invalid Object Selected")
    oEntOpt.AddAllowedClass(GetType(Profile), True)
    Dim oEntRes As PromptEntityResult = ActEdt.GetEntity(oEntOpt)
    If oEntRes.Status = PromptStatus.OK Then
      Dim oVtxLst As New List(Of Vertex3d)
      Using oTrs As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction()
        Dim oPrf As Profile = oEntRes.ObjectId.GetObject(OpenMode.ForRead)
        Dim oObjCol As New DBObjectCollection()
        oPrf.Explode(oObjCol)
        ' The first object from the profile's explode must be a block reference, or the cast
        ' fails. Exploding that block gives the individual segments.
        Using oBlkRef As BlockReference = CType(oObjCol(0), BlockReference)
          Dim oObjCol2 As New DBObjectCollection()
          oBlkRef.Explode(oObjCol2)
          For Each oEnt As Autodesk.AutoCAD.DatabaseServices.Entity In oObjCol2
            If TypeOf oEnt Is Line Then
              Dim oLin As Line = CType(oEnt, Line)
              ' Only the first line adds its start point; every line then adds its end point,
              ' which chains lines that meet end to start. Lines (0,0)-(10,2) and (10,2)-(20,1)
              ' give vertices (0,0), (10,2) and (20,1). Entities other than lines add no vertices.
              If oVtxLst.Count = 0 Then
                Dim oVtx As New Vertex3d()
                oVtx.Point = oLin.StartPoint
                oVtxLst.Add(oVtx)
              End If
              Dim oVtx2 As New Vertex3d()
              oVtx2.Point = oLin.EndPoint
              oVtxLst.Add(oVtx2)
            End If
          Next
          ' Exploded objects are never added to the database, so they are disposed here by hand.
          For Each oObj As DBObject In oObjCol2
            oObj.Dispose()
          Next
        End Using
        ' Disposal starts at index 1 because the Using block has already disposed the block
        ' reference at index 0.
        For i As Integer = 1 To oObjCol.Count - 1
          oObjCol(i).Dispose()
        Next
        ' Aborting leaves the drawing untouched. Only the collected points carry over to the
        ' second transaction.
        oTrs.Abort()
      End Using
      Using oTrs As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction()
        Dim oBlkTbr As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
        Using oPoly As New Polyline(oVtxLst.Count)
          oPoly.SetDatabaseDefaults()
          For i As Integer = 0 To oVtxLst.Count - 1
            ' Each point is flattened to 2D. The bulge comes from the stored vertex, which was
            ' never set above.
            oPoly.AddVertexAt(i, SupExtPoint3d.To2D(oVtxLst(i).Point), oVtxLst(i).Bulge, 0.0, 0.0)
          Next
          oBlkTbr.AppendEntity(oPoly)
          oTrs.AddNewlyCreatedDBObject(oPoly, True)
        End Using
        oTrs.Commit()
      End Using
    End If
  End Sub
End Module
