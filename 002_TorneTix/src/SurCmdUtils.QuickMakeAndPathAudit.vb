' QuickMake builds a new TIN surface from the points of selected entities. If the Density option
' is chosen, it first rewrites each point's elevation from the count of neighbours within a search
' radius. PathAudit goes through every surface in the active Civil document. It checks that the
' DEM files of grid surfaces and the enabled XML file operations of TIN surfaces still exist. When
' a file is missing, it searches the folder returned by SupExtEditor.DwgPath, including
' subfolders, and repoints the definition to the first file with the same name. Each command does
' all its database work inside one transaction that is committed at the end.
Imports DotNetSupp
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.ApplicationServices
Imports System.Reflection

Partial Public Module SurCmdUtils
    ''' <summary>
    ''' The prompts come in a fixed order: selection, option, then (for Density) radius and
    ''' elevation factor. Each answer is stored under the "C3DTools" key and the command name, so
    ''' the next run offers it as the default.
    ''' </summary>
    Public Sub QuickMake()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Dim strCmdNam As String = "SurQuiMak"

        Dim tvs As New List(Of TypedValue)

        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Select Surface Objects ...", True)
        ' A start filter of "*" matches any entity type, so every selected object is kept.
        tvs.Add(New TypedValue(DxfCode.Start, "*"))

        Dim selfil As New SelectionFilter(tvs.ToArray())
        Dim lckRes As PromptSelectionResult
        lckRes = SupExtEditor.ActEdt().GetSelection(selfil)
        ' A cancelled selection leaves Value as Nothing, so the command ends before any prompt is
        ' shown or any transaction is started.
        If lckRes.Value Is Nothing Then Exit Sub

        Dim pkoOpt As New PromptKeywordOptions(vbLf & "DS> Option:")
        pkoOpt.Keywords.Add("Density")
        pkoOpt.Keywords.Add("Standard")

        ' "Standard" is the default when nothing has been stored yet.
        pkoOpt.Keywords.Default = GenRegistry.RegGetValue("C3DTools", strCmdNam, "PriOpt", "Standard")

        Dim prsKey As PromptResult = SupExtEditor.ActEdt().GetKeywords(pkoOpt)

        If prsKey.Status = PromptStatus.OK Then

            Dim plnPts As New List(Of Point3d)

            ' The option is saved before the transaction starts, so it is remembered even if a
            ' later step does not finish.
            GenRegistry.RegPutValue("C3DTools", strCmdNam, "PriOpt", prsKey.StringResult)

            Using actTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

                Dim btbMspc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)

                Dim datStr As Date = Now
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Collecting Points ... ", False)
                GenSystem.DoEvents()
                For Each tidCal As ObjectId In lckRes.Value.GetObjectIds
                    ' Points from each entity are appended in selection order; duplicates across
                    ' entities stay in the list until PurgeDups runs.
                    Dim tpsPts As List(Of Point3d) = SupExtEntity.Points(CType(tidCal.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity), 0.0)
                    plnPts.AddRange(tpsPts.ToArray)
                Next
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Collecting Points ... " & Now.Subtract(datStr).TotalSeconds.ToString("0.0000 Seconds"), True)
                GenSystem.DoEvents()

                ' Only "Density" changes the points; "Standard" passes the collected points
                ' through unchanged.
                Select Case prsKey.StringResult
                    Case "Density"
                        Dim drsoDist As New PromptDistanceOptions(vbNewLine & "DS> Search Radius:")
                        ' The radius defaults to 10.0 when none is stored; with UseDefaultValue
                        ' and AllowNone set, pressing Enter accepts that default.
                        drsoDist.DefaultValue = GenRegistry.RegGetValue("C3DTools", strCmdNam, "DenRad", 10.0)
                        drsoDist.UseDefaultValue = True
                        drsoDist.AllowNone = True
                        Dim drsDist As PromptDoubleResult = SupExtEditor.ActEdt().GetDistance(drsoDist)
                        If drsDist.Status = PromptStatus.OK Then

                            Dim pkoElv As New PromptKeywordOptions(vbLf & "DS> Elev Factor:")
                            pkoElv.Keywords.Add("Add")
                            pkoElv.Keywords.Add("Subtract")
                            pkoElv.Keywords.Add("Multiply")
                            pkoElv.Keywords.Add("Divide")
                            pkoElv.Keywords.Add("None")
                            pkoElv.Keywords.Default = GenRegistry.RegGetValue("C3DTools", strCmdNam, "DenOpt", "None")
                            pkoElv.AllowNone = True
                            Dim prsElv As PromptResult = SupExtEditor.ActEdt().GetKeywords(pkoElv)
                            If prsElv.Status = PromptStatus.OK Then

                                Dim datDen As Date = Now
                                Dim plnDst As New List(Of Point3d)

                                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Applying Density ... ", False)
                                GenSystem.DoEvents()

                                ' Every point is compared with every other point, so 1,000 points
                                ' cost 1,000,000 distance checks. A point equal to the origin is
                                ' skipped, so exact duplicates never count as neighbours of each
                                ' other.
                                For Each ptsOrg As Point3d In plnPts
                                    Dim iniPts As Integer = 0

                                    For Each ptsTst As Point3d In plnPts
                                        If Not ptsOrg.Equals(ptsTst) Then
                                            If SupExtPoint3d.DistanceTo(ptsOrg, ptsTst, False) <= drsDist.Value Then
                                                iniPts += 1
                                            End If
                                        End If
                                    Next

                                    ' Worked example with Z = 100 and 3 neighbours: Add gives 103,
                                    ' Subtract 97, Multiply 300, Divide 33.33 and None 3. Divide
                                    ' keeps Z when there are no neighbours, while Multiply gives
                                    ' 0.
                                    Dim dblNewVal As Double = ptsOrg.Z

                                    Select Case prsElv.StringResult
                                        Case "Add"
                                            dblNewVal += iniPts
                                        Case "Subtract"
                                            dblNewVal -= iniPts
                                        Case "Multiply"
                                            dblNewVal *= iniPts
                                        Case "Divide"
                                            If iniPts <> 0 Then dblNewVal /= iniPts
                                        Case "None"
                                            dblNewVal = iniPts
                                    End Select
                                    plnDst.Add(New Point3d(ptsOrg.X, ptsOrg.Y, dblNewVal))

                                Next

                                ' The collected points are replaced by the adjusted ones.
                                ' Neighbour counts were always taken from the original positions,
                                ' because plnDst is separate from the list being scanned.
                                plnPts = New List(Of Point3d)(plnDst.ToArray)

                                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Applying Density ... " & Now.Subtract(datDen).TotalSeconds.ToString("0.0000 Seconds"), True)
                                GenSystem.DoEvents()

                                ' The radius and factor are stored only after density has actually
                                ' been applied.
                                GenRegistry.RegPutValue("C3DTools", strCmdNam, "DenRad", drsDist.Value)
                                GenRegistry.RegPutValue("C3DTools", strCmdNam, "DenOpt", prsElv.StringResult)
                                plnDst.Clear()
                            End If
                        End If
                End Select

                'Make Sure that the list has no Duplicates
                SupExtPoint3d.PurgeDups(plnPts, False)

                ' A triangulated surface needs at least three points. With two or fewer, no
                ' surface is made, but the transaction is still committed.
                If plnPts.Count > 2 Then

                    Dim datTom As Date = Now
                    ' The surface is named by the key that GenDateTime.DateTimeKey returns, and
                    ' the same name appears in both progress messages.
                    Dim strNam As String = GenDateTime.DateTimeKey(Nothing)
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Creating TinSurface [" & strNam & "] with (" & plnPts.Count & ") Points ... ", False)
                    GenSystem.DoEvents()
                    Dim cdoDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
                    Dim strPassingName As String = "Border Only"
                    ' The style is looked up by name and added only when absent, so repeated runs
                    ' reuse the same style.
                    If cdoDoc.Styles.SurfaceStyles.Contains(strPassingName) = False Then
                        cdoDoc.Styles.SurfaceStyles.Add(strPassingName)
                    End If
                    Dim sidSty As ObjectId = CivilApplication.ActiveDocument.Styles.SurfaceStyles(strPassingName)
                    ' TinSurface.Create returns an ObjectId, which is opened for write in this
                    ' transaction so the description and vertices can be set.
                    Dim tinSur As TinSurface = CType(TinSurface.Create(strNam, sidSty).GetObject(OpenMode.ForWrite), TinSurface)
                    tinSur.Description = "Created with AlreMex C3DTools"
                    tinSur.AddVertices(SupExtPntCollection.ToCollection(plnPts))
                    ' Rebuild is called once, after all vertices have been added, so the surface
                    ' is processed from the complete point set.
                    tinSur.Rebuild()
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Creating TinSurface [" & strNam & "] with (" & plnPts.Count & ") Points ... " & Now.Subtract(datTom).TotalSeconds.ToString("0.000 Seconds"), True)
                    GenSystem.DoEvents()
                End If

                ' Without Commit, disposing the transaction would roll back the new surface and
                ' any style added.
                actTrn.Commit()

            End Using
        End If

    End Sub

    ''' <summary>
    ''' Each surface is opened and checked in turn. Only file paths that are missing are changed;
    ''' found files are just reported.
    ''' </summary>
    Public Sub PathAudit()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        ' This folder is the root of the recursive search for missing files.
        Dim strPth As String = SupExtEditor.DwgPath(SupExtEditor.ActEdt())

        Using actTrn As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction

            Dim cdoC3D As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

            For Each sidSur As ObjectId In cdoC3D.GetSurfaceIds
                ' Surfaces are opened for write because a DEM or XML path may be reassigned below.
                Dim ctnPnt As Autodesk.Civil.DatabaseServices.Surface = CType(sidSur.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Surface)

                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Surface: " & ctnPnt.Name & " (" & SupExtObjectId.AsString(sidSur) & ")", True)

                If TypeOf ctnPnt Is Autodesk.Civil.DatabaseServices.GridSurface Then

                    Dim gdSur As GridSurface = CType(ctnPnt, GridSurface)

                    ' Every DEM definition is checked, whereas TIN XML operations are checked only
                    ' when they are enabled.
                    For i As Int32 = 0 To gdSur.DEMFilesDefinition.Count - 1
                        Dim demDef As SurfaceOperationAddDEMFile = gdSur.DEMFilesDefinition.Item(i)
                        Dim strFul As String = demDef.DEMFileName
                        If File.Exists(strFul) Then
                            'Make Sure we Exist
                            SupExtEditor.EchoString(SupExtEditor.ActEdt(), StrDup(4, " ") & strFul & " (Found)", True)
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt(), StrDup(4, " ") & "Missing: " & strFul, True)
                            Dim strNam As String = Path.GetFileName(strFul)
                            ' The search matches the file name only, in all subfolders; when
                            ' several files match, the first one returned is used.
                            Dim strFiles() As String = System.IO.Directory.GetFiles(strPth, strNam, IO.SearchOption.AllDirectories)
                            If strFiles.Length > 0 Then
                                Dim strChg As String = strFiles(0)
                                ' The new path is written straight into the DEM definition; grid
                                ' surfaces are not rebuilt afterwards.
                                demDef.DEMFileName = strChg
                                SupExtEditor.EchoString(SupExtEditor.ActEdt(), StrDup(4, " ") & "Changed: " & strChg, True)
                            End If
                        End If
                    Next

                ElseIf TypeOf ctnPnt Is Autodesk.Civil.DatabaseServices.TinSurface Then

                    Dim tinSur As TinSurface = CType(ctnPnt, TinSurface)
                    ' Surfaces without operations are skipped, and so are not rebuilt.
                    If tinSur.Operations.Count > 0 Then
                        For j As Int32 = 0 To tinSur.Operations.Count - 1
                            Dim surOpe As Autodesk.Civil.DatabaseServices.SurfaceOperation = tinSur.Operations(j)
                            If TypeOf surOpe Is SurfaceOperationAddXmlFile Then
                                ' Disabled XML operations are ignored, even if their file is
                                ' missing.
                                If surOpe.Enabled Then
                                    Dim xmlAdd As SurfaceOperationAddXmlFile = CType(surOpe, SurfaceOperationAddXmlFile)
                                    Dim strFul As String = xmlAdd.XmlFileName
                                    If File.Exists(strFul) = True Then
                                        'Make Sure we Exist
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt(), StrDup(4, " ") & strFul & " (Found)", True)
                                    Else
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt(), StrDup(4, " ") & "Missing: " & strFul, True)
                                        Dim strNam As String = Path.GetFileName(strFul)
                                        Dim strFiles() As String = System.IO.Directory.GetFiles(strPth, strNam, IO.SearchOption.AllDirectories)
                                        If strFiles.Length > 0 Then
                                            Dim strChg As String = strFiles(0)
                                            ' The path is assigned through late-bound CallByName
                                            ' on the XmlFileName property rather than by a direct
                                            ' assignment.
                                            CallByName(xmlAdd, "XmlFileName", CallType.Set, strChg)
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt(), StrDup(4, " ") & "Changed: " & strChg, True)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' Rebuild runs once per TIN surface after all its operations have been
                        ' checked, even when no path was changed.
                        tinSur.Rebuild()
                    End If
                End If

            Next

            ' Commit keeps the reassigned paths and rebuilt surfaces; without it they would be
            ' rolled back on dispose.
            actTrn.Commit()

        End Using

    End Sub

End Module
