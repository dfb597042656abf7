' Two Civil 3D commands share this module. QuickMake gathers points from the selected entities and
' can replace each point's elevation with a value based on how many neighbours it has. It then
' removes duplicates and builds a TIN surface with a "Border Only" style, all in one transaction.
' PathAudit walks every surface in the active drawing and checks that grid DEM files and enabled
' TIN XML-file operations still exist on disk. When a file is missing, it searches the drawing's
' folder tree by file name and repoints the surface to the first match.
Imports DotNetSupp
Imports TorneTix.SupExtDatabase
Imports TorneTix.SupExtEditor
Imports TorneTix.SupExtEntity
Imports TorneTix.SupExtLayer
Imports TorneTix.SupExtPoint3d
Imports TorneTix.SupExtPointCloud
Imports TorneTix.SupExtPoint3dCollection
Imports TorneTix.SupExtPolyline3d
Imports TorneTix.SupExtPoint2d
Imports TorneTix.SupExtRegApp
Imports TorneTix.SupExtStr
Imports TorneTix.SupExtXData
Imports TorneTix.SupExtTin
Imports TorneTix.SupExtBox3d
Imports TorneTix.SupExtCurve3d
Imports TorneTix.SupExtCivilDocument
Imports TorneTix.SupExtObjectId
Imports TorneTix.SupExtGrader
Imports TorneTix.SupExtVector3d
Imports TorneTix.SupExtTypedValue
Imports TorneTix.GenText
Imports TorneTix.GenDateTime
Imports TorneTix.SupExtLineWork
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports ArxSharp
Imports System.IO


Partial Public Module SurCmdUtils

    ''' <summary>
    ''' Points are collected before the density prompts, so cancelling those prompts still builds a
    ''' surface from the raw points. The surface is built only if at least three unique points
    ''' remain.
    ''' </summary>
    Public Sub QuickMake()

        SetCommandHelp(ActEdt, "")

        Const sCmdName As String = "SurQuiMak"

        Dim oSelTyd As SelectionFilter

        Dim oSelTyvLst As New List(Of TypedValue)
        Dim oSelRes As PromptSelectionResult
        Dim oPric As List(Of Point3d)
        Dim oPriOpt As PromptKeywordOptions
        Dim oPriRes As PromptResult
        Dim oDenOpt As PromptDistanceOptions
        Dim oDenRes As PromptDoubleResult
        Dim oDefOpt As PromptKeywordOptions
        Dim oDefRes As PromptResult
        Dim dStaTim As Date

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Surface Objects ...", True)

        ' "*" on DxfCode.Start matches every entity type, so the selection accepts anything. Which
        ' entities actually contribute points depends on SupExtEntity.Points.
        oSelTyvLst.Add(New TypedValue(DxfCode.Start, "*"))

        oSelTyd = New SelectionFilter(oSelTyvLst.ToArray)

        oSelRes = SupExtEditor.ActEdt.GetSelection(oSelTyd)

        ' Only a Nothing selection value ends the command; the prompt status itself is not
        ' checked.
        If oSelRes.Value Is Nothing Then Exit Sub

        oPriOpt = New PromptKeywordOptions(vbLf & "DS> Option:")
        oPriOpt.Keywords.Add("Density")
        oPriOpt.Keywords.Add("Standard")
        ' The default comes from the registry and is "Standard" on the first run. It is written
        ' back below only after the user answers OK.
        oPriOpt.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", sCmdName, "PriOpt", "Standard")
        oPriRes = SupExtEditor.ActEdt.GetKeywords(oPriOpt)
        If oPriRes.Status <> PromptStatus.OK Then Exit Sub
        oPric = New List(Of Point3d)

        DotNetSupp.GenRegistry.RegPutValue("C3DTools", sCmdName, "PriOpt", oPriRes.StringResult)
        Using oTrn = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim oBtr = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

            dStaTim = Now()

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Points ... ", False)
            DotNetSupp.GenSystem.DoEvents()
            For Each oObjId As ObjectId In oSelRes.Value.GetObjectIds

                Dim oEnt = DirectCast(oObjId.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                ' Points from all entities are simply concatenated. Duplicates are kept until
                ' PurgeDups runs after the density step.
                Dim oPoiCol = SupExtEntity.Points(oEnt, 0.0)
                oPric.AddRange(oPoiCol.ToArray)

            Next

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Points ... " & Now.Subtract(dStaTim).TotalSeconds.ToString("0.0000 Seconds"), True)
            DotNetSupp.GenSystem.DoEvents()

            If oPriRes.StringResult = "Density" Then

                oDenOpt = New PromptDistanceOptions(vbNewLine & "DS> Search Radius:")
                oDenOpt.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools", sCmdName, "DenRad", 10.0)
                oDenOpt.UseDefaultValue = True
                ' With UseDefaultValue and AllowNone, pressing Enter accepts the stored radius,
                ' which starts at 10.0.
                oDenOpt.AllowNone = True
                oDenRes = SupExtEditor.ActEdt.GetDistance(oDenOpt)
                ' If the radius or factor prompt is cancelled, the density step is skipped without
                ' a message. The registry values then stay unchanged and the unmodified points are
                ' used.
                If oDenRes.Status = PromptStatus.OK Then

                    oDefOpt = New PromptKeywordOptions(vbLf & "DS> Elev Factor:")
                    oDefOpt.Keywords.Add("Add")
                    oDefOpt.Keywords.Add("Subtract")
                    oDefOpt.Keywords.Add("Multiply")
                    oDefOpt.Keywords.Add("Divide")
                    oDefOpt.Keywords.Add("None")
                    oDefOpt.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", sCmdName, "DenOpt", "None")
                    oDefOpt.AllowNone = True
                    oDefRes = SupExtEditor.ActEdt.GetKeywords(oDefOpt)
                    If oDefRes.Status = PromptStatus.OK Then

                        dStaTim = Now()
                        Dim oPriAftDenCol As New List(Of Point3d)

                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Applying Density ... ", False)
                        DotNetSupp.GenSystem.DoEvents()

                        ' Every point is compared with every other point, so n points cost n*(n-1)
                        ' distance checks; 10,000 points need about 100 million. Equals skips the
                        ' point itself, but it also skips exact copies, so duplicates never count
                        ' as each other's neighbours.
                        For Each oPoi In oPric
                            Dim iCouPoi = 0
                            For Each oPoi2 In oPric
                                If oPoi.Equals(oPoi2) = False Then
                                    If SupExtPoint3d.DistanceTo(oPoi, oPoi2, False) <= oDenRes.Value Then iCouPoi += 1
                                End If
                            Next
                            Dim dZNewVal As Double = oPoi.Z
                            ' Example: a point with Z 100 and 3 neighbours within the radius
                            ' becomes 103 with Add, 97 with Subtract, 300 with Multiply, 33.333
                            ' with Divide, and 3 with None. None replaces the elevation with the
                            ' neighbour count. Zero neighbours gives Z 0 under Multiply and leaves
                            ' Z unchanged under Divide.
                            Select Case oDefRes.StringResult
                                Case "Add"
                                    dZNewVal += iCouPoi
                                Case "Subtract"
                                    dZNewVal -= iCouPoi
                                Case "Multiply"
                                    dZNewVal *= iCouPoi
                                Case "Divide"
                                    If iCouPoi <> 0 Then dZNewVal /= iCouPoi
                                Case "None"
                                    dZNewVal = iCouPoi
                            End Select
                            oPriAftDenCol.Add(New Point3d(oPoi.X, oPoi.Y, dZNewVal))
                        Next

                        ' The adjusted points replace the collected list, so the original
                        ' elevations are no longer used.
                        oPric = New List(Of Point3d)(oPriAftDenCol.ToArray)

                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Applying Density ... " & Now.Subtract(dStaTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                        DotNetSupp.GenSystem.DoEvents()

                        ' The radius and factor are saved only after the density pass has
                        ' finished.
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", sCmdName, "DenRad", oDenRes.Value)
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", sCmdName, "DenOpt", oDefRes.StringResult)

                        oPriAftDenCol.Clear()

                    End If
                End If

            End If

            ' This runs after the density pass. Identical input points got identical counts and
            ' therefore identical new elevations, so they still collapse to one point here.
            SupExtPoint3d.PurgeDups(oPric, False)

            Dim dTinCreSta As Date
            ' A TIN needs at least three points. With fewer, nothing is created, but the
            ' transaction is still committed.
            If oPric.Count > 2 Then
                dTinCreSta = Now()
                Dim sTinNam = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating TinSurface [" & sTinNam & "] with (" & oPric.Count & ") Points ... ", False)
                DotNetSupp.GenSystem.DoEvents()
                Dim oDoc = CivilApplication.ActiveDocument

                ' The style is added with its default settings only when no style of that name
                ' exists. An existing "Border Only" style is reused unchanged.
                If CivilApplication.ActiveDocument.Styles.SurfaceStyles.Contains("Border Only") = False Then
                    CivilApplication.ActiveDocument.Styles.SurfaceStyles.Add("Border Only")
                End If

                Dim oSurStyId = CivilApplication.ActiveDocument.Styles.SurfaceStyles.Item("Border Only")

                ' Create adds the surface to the database. It is then opened for write inside the
                ' current transaction so vertices can be added.
                Dim oTinSurId = TinSurface.Create(sTinNam, oSurStyId)
                Dim oTinSur = DirectCast(oTinSurId.GetObject(OpenMode.ForWrite), TinSurface)
                oTinSur.Description = "Created with AlreMex C3DTools"
                oTinSur.AddVertices(SupExtPntCollection.ToCollection(oPric))
                ' Rebuild triangulates the added vertices; without it the surface would not
                ' reflect the new points.
                oTinSur.Rebuild()
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating TinSurface [" & sTinNam & "] with (" & oPric.Count & ") Points ... " & Now.Subtract(dTinCreSta).TotalSeconds.ToString("0.000 Seconds"), True)
                DotNetSupp.GenSystem.DoEvents()
            End If
            oTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Each surface is reported by name and id, followed by one indented line for each referenced
    ''' file: Found, Missing, or Changed with the new path.
    ''' </summary>
    Public Sub PathAudit()
        SetCommandHelp(ActEdt, "")

        ' The drawing's folder is the root of every replacement search, and each search scans all
        ' of its subfolders.
        Dim sCanDir = SupExtEditor.DwgPath(ActEdt)
        Dim oDbs = Core.Application.DocumentManager.MdiActiveDocument.Database

        Using oTrn = oDbs.TransactionManager.StartTransaction

            Dim oCivDoc = CivilApplication.ActiveDocument
            For Each oSurObjId As ObjectId In oCivDoc.GetSurfaceIds
                ' Surfaces are opened for write because file paths in their definitions may be
                ' changed.
                Dim oSur = DirectCast(oSurObjId.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Surface)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Surface: " & oSur.Name & " (" & SupExtObjectId.AsString(oSurObjId) & ")", True)
                If TypeOf oSur Is GridSurface Then
                    Dim oSurGrd = DirectCast(oSur, GridSurface)
                    For i = 0 To oSurGrd.DEMFilesDefinition.Count - 1
                        Dim oSurOpeAddDemFil = oSurGrd.DEMFilesDefinition(i)
                        Dim sSurDemOldFilPat = oSurOpeAddDemFil.DEMFileName
                        ' A relative stored path is resolved by File.Exists against the process's
                        ' current directory, not the drawing folder.
                        If File.Exists(sSurDemOldFilPat) Then
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, StrDup(4, " ") & sSurDemOldFilPat & " (Found)", True)
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, StrDup(4, " ") & "Missing: " & sSurDemOldFilPat, True)
                            Dim sSurDemOldFilPatNam = Path.GetFileName(sSurDemOldFilPat)
                            ' Only the file name is matched. For example, a missing
                            ' C:\old\dem\a.tif matches any a.tif below the drawing folder. When
                            ' several files match, the first one GetFiles returns is used, and
                            ' that order is not guaranteed.
                            Dim oPotChiOldFilPatArr = Directory.GetFiles(sCanDir, sSurDemOldFilPatNam, SearchOption.AllDirectories)
                            If oPotChiOldFilPatArr.Length > 0 Then
                                Dim sSurDemNewFilPat = oPotChiOldFilPatArr(0)
                                ' The DEM path is changed in place in the grid definition; no
                                ' rebuild follows for grid surfaces in this loop.
                                oSurOpeAddDemFil.DEMFileName = sSurDemNewFilPat
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, StrDup(4, " ") & "Changed: " & sSurDemNewFilPat, True)
                            End If
                        End If
                    Next
                ElseIf TypeOf oSur Is TinSurface Then
                    Dim oSurTin = DirectCast(oSur, TinSurface)
                    If oSurTin.Operations.Count > 0 Then
                        For i = 0 To oSurTin.Operations.Count - 1
                            Dim oSurOpe = oSurTin.Operations(i)
                            ' Disabled XML operations and all other operation types are skipped
                            ' entirely and are not reported.
                            If TypeOf oSurOpe Is SurfaceOperationAddXmlFile AndAlso oSurOpe.Enabled Then
                                Dim oSurOpeAddXml = DirectCast(oSurOpe, SurfaceOperationAddXmlFile)
                                Dim sSurXmlOldFilPat = oSurOpeAddXml.XmlFileName
                                If File.Exists(sSurXmlOldFilPat) Then
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, StrDup(4, " ") & sSurXmlOldFilPat & " (Found)", True)
                                Else
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, StrDup(4, " ") & "Missing: " & sSurXmlOldFilPat, True)
                                    Dim sSurXmlOldFilPatNam = Path.GetFileName(sSurXmlOldFilPat)
                                    Dim oPotChiOldFilPatArr = Directory.GetFiles(sCanDir, sSurXmlOldFilPatNam, SearchOption.AllDirectories)
                                    If oPotChiOldFilPatArr.Length > 0 Then
                                        Dim sSurXmlNewFilPat = oPotChiOldFilPatArr(0)
                                        ' The new path is assigned through late binding with
                                        ' CallByName, not by setting the property directly.
                                        CallByName(oSurOpeAddXml, "XmlFileName", CallType.Set, sSurXmlNewFilPat)
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, StrDup(4, " ") & "Changed: " & sSurXmlNewFilPat, True)
                                    End If
                                End If
                            End If
                        Next
                        ' Every TIN surface that has operations is rebuilt, even when none of its
                        ' paths changed.
                        oSurTin.Rebuild()
                    End If
                End If
            Next
            ' One commit at the end saves all path changes across all surfaces together.
            oTrn.Commit()
        End Using
    End Sub

End Module
