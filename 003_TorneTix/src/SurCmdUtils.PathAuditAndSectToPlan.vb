' Two command routines for Civil 3D surfaces and cross sections. PathAudit goes through every
' surface in the active Civil document. For each grid surface it reports the DEM sources, and for
' each TIN surface the enabled XML sources. Any missing source file is repointed to the first file
' of the same name found beneath the drawing's folder. SectToPlan is a keyword menu whose options
' share settings kept in the registry: Tag places station/elevation MText marks on drawn sections,
' Breaks places numbered text labels at picked points, Interval sets the station step Tag adds for
' its next default, and Process turns selected section polylines into plan 3D polylines along a
' chosen alignment, reading the Tag and Breaks annotations back from the selection.
Option Explicit On
Option Strict On

Imports System.IO
Imports DotNetSupp
Imports DotNetSupp.GenSelections

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Partial Public Module SurCmdUtils

#Region "SurPathAudit"

   ''' <summary>
   ''' All surface edits happen in one transaction that is committed only after every surface is
   ''' handled; an exception, for example from Directory.GetFiles on an unreadable folder, leaves
   ''' the Using block without Commit, so the transaction is disposed and the edits are discarded.
   ''' </summary>
   Public Sub PathAudit()

      SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
      ' Folder of the current drawing; it is the root of the recursive search, so a missing source
      ' can only be recovered from this folder or its subfolders.
      Dim sActPath As String = SupExtEditor.DwgPath(SupExtEditor.ActEdt)

      Dim dbs As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
      Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = dbs.TransactionManager.StartTransaction

         Dim civdoc As CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

         '## PROCESS SURFACE
         For Each sSurOid In civdoc.GetSurfaceIds

            Dim oSurOid As ObjectId = CType(sSurOid, ObjectId)
            ' Surfaces are opened for write because a source path may be rewritten below; a
            ' surface that is neither grid nor TIN is only reported by name.
            Dim oSurf As Autodesk.Civil.DatabaseServices.Surface = CType(oSurOid.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Surface)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Surface: " & oSurf.Name & " (" & SupExtObjectId.AsString(oSurOid) & ")", True)

            ' ## GRID SURFACE
            If TypeOf oSurf Is GridSurface Then
               Dim oGridSurf As GridSurface = CType(oSurf, GridSurface)

               ' Each DEM definition is checked on its own, and a file that still exists is left
               ' untouched.
               For i As Integer = 0 To oGridSurf.DEMFilesDefinition.Count - 1
                  Dim oSurfOpn As SurfaceOperationAddDEMFile = CType(oGridSurf.DEMFilesDefinition.Item(i), SurfaceOperationAddDEMFile)

                  '## FILE FOUND
                  Dim sDemFile As String = oSurfOpn.DEMFileName
                  If File.Exists(sDemFile) Then
                     SupExtEditor.EchoString(SupExtEditor.ActEdt, StrDup(4, " ") & sDemFile & " (Found)", True)
                  Else
                     '## FILE MISSING
                     SupExtEditor.EchoString(SupExtEditor.ActEdt, StrDup(4, " ") & "Missing: " & sDemFile, True)
                     Dim sFile As String = Path.GetFileName(sDemFile)
                     ' Searches for the bare file name at any depth under the drawing folder; with
                     ' several matches the first one Directory.GetFiles lists is taken, and with
                     ' none the old path stays and only the Missing line is printed.
                     Dim aDemFiles As String() = Directory.GetFiles(sActPath, sFile, SearchOption.AllDirectories)

                     If aDemFiles.Length > 0 Then
                        Dim sRtnFile As String = aDemFiles(0)
                        oSurfOpn.DEMFileName = sRtnFile
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, StrDup(4, " ") & "Changed: " & sRtnFile, True)
                     End If
                  End If
               Next

               ' ## TIN SURFACE
            ElseIf TypeOf oSurf Is TinSurface Then
               Dim oTinSurf As TinSurface = CType(oSurf, TinSurface)

               ' Only a TIN with at least one operation is scanned and rebuilt; one without
               ' operations is left as it is.
               If oTinSurf.Operations.Count > 0 Then
                  For i As Integer = 0 To oTinSurf.Operations.Count - 1
                     Dim oSurfOpn As SurfaceOperation = oTinSurf.Operations.Item(i)
                     ' Only enabled XML-file operations are audited; other operation types and
                     ' disabled XML imports are skipped.
                     If TypeOf oSurfOpn Is SurfaceOperationAddXmlFile Then
                        If oSurfOpn.Enabled Then
                           Dim oSurfXmlOpn As SurfaceOperationAddXmlFile = CType(oSurfOpn, SurfaceOperationAddXmlFile)

                           '## FILE FOUND
                           Dim sXmlFile As String = oSurfXmlOpn.XmlFileName
                           If File.Exists(sXmlFile) Then
                              SupExtEditor.EchoString(SupExtEditor.ActEdt, StrDup(4, " ") & sXmlFile & " (Found)", True)
                           Else
                              '## FILE MISSING
                              SupExtEditor.EchoString(SupExtEditor.ActEdt, StrDup(4, " ") & "Missing: " & sXmlFile, True)
                              Dim sFile As String = Path.GetFileName(sXmlFile)
                              Dim aXmlFiles As String() = Directory.GetFiles(sActPath, sFile, SearchOption.AllDirectories)

                              If aXmlFiles.Length > 0 Then
                                 Dim sRtnFile As String = aXmlFiles(0)
                                 ' The found path is written to the operation's XmlFileName
                                 ' property through a late-bound set by name.
                                 CallByName(oSurfXmlOpn, "XmlFileName", CallType.Set, sRtnFile)
                                 SupExtEditor.EchoString(SupExtEditor.ActEdt, StrDup(4, " ") & "Changed: " & sRtnFile, True)
                              End If
                           End If

                        End If
                     End If
                  Next

                  ' Rebuild runs once, after all operations are visited, and runs even when no
                  ' path was changed.
                  oTinSurf.Rebuild()

               End If

            End If

         Next

         acTrans.Commit()
      End Using

   End Sub

#End Region

#Region "SurSectToPlan"

   ''' <summary>
   ''' Each run carries out a single menu option and returns; the interval and the Tag defaults are
   ''' locals, so only values written to the registry carry over to the next run.
   ''' </summary>
   Public Sub SectToPlan()

      Dim dInitSta As Double
      Dim dInitEle As Double

      SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

      '## SECTION STATION
      Dim dSectSta As Double = CDbl(GenRegistry.RegGetValue("C3DTools", "SurCnvSec", "IntOpt", 100.0))
      ' The interval is read from the registry, falling back to 100.0, and is shown before the
      ' menu as the step Tag will add to each station.
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Interval (" & dSectSta.ToString("0.00") & ")", True)

      '## MENU PROMPT
      Dim pKey As New PromptKeywordOptions(vbCrLf & "DS> Option ")
      pKey.Keywords.Add("Breaks")
      pKey.Keywords.Add("Interval")
      pKey.Keywords.Add("Process")
      pKey.Keywords.Add("Tag")
      ' The default keyword is the last option chosen, stored under KeyOpt, with Tag on first use.
      pKey.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", "SurCnvSec", "KeyOpt", "Tag"))

      Dim rKey As PromptResult = SupExtEditor.ActEdt.GetKeywords(pKey)

      If rKey.Status = PromptStatus.OK Then
         ' The choice is saved before it is acted on, so it becomes the next default even if its
         ' later prompts are cancelled.
         GenRegistry.RegPutValue("C3DTools", "SurCnvSec", "KeyOpt", rKey.StringResult)

         ' Matching is on the upper-cased keyword, so the spelling case of the result does not
         ' matter.
         Select Case rKey.StringResult.ToUpper
            Case "BREAKS"

               '## PROMPT STRING PARAM
               Dim pStr As New PromptStringOptions(vbCrLf & "DS> Break ID String:")
               ' The ID template defaults to the last one used; every # in it is replaced by the
               ' running label number.
               pStr.DefaultValue = CStr(GenRegistry.RegGetValue("C3DTools", "SurCnvSec", "IdsOpt", "EP#"))
               pStr.UseDefaultValue = True

               Dim rStr As PromptResult = SupExtEditor.ActEdt.GetString(pStr)

               If rStr.Status = PromptStatus.OK Then
                  GenRegistry.RegPutValue("C3DTools", "SurCnvSec", "IdsOpt", rStr.StringResult)

                  '## GET OSMODE, etc
                  Dim iOsnap As Integer = CInt(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("OSMODE"))
                  SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Osnap set to EndPoint ...", True)
                  ' The current OSMODE is read first and written back after the loop; meanwhile
                  ' only endpoint snap is active, so picks land on polyline vertices.
                  Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("OSMODE", 1)

                  ' Label counter starting at 1 and advanced only after a label is placed, so with
                  ' template EP# the labels read EP1, EP2, EP3 in pick order.
                  Dim i As Integer = 1
                  Do

                     '## PROMPT POINT PARAMS
                     Dim pOpt As New PromptPointOptions(vbCrLf & "DS> Break Point:")
                     ' AllowNone lets Enter end the loop; any status other than OK, cancel
                     ' included, exits it.
                     pOpt.AllowNone = True

                     Dim rPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(pOpt)

                     If rPnt.Status = PromptStatus.OK Then
                        Dim sId As String = rStr.StringResult
                        sId = sId.Replace("#", i.ToString)

                        ' Each label is committed in its own transaction, so labels placed before
                        ' the loop ends are kept.
                        Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                           Dim acBlkTblRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                           Dim oId As New DBText
                           oId.SetDatabaseDefaults()
                           oId.TextString = sId
                           ' Height is a quarter of the drawing's TEXTSIZE, e.g. TEXTSIZE 2.0
                           ' gives labels 0.5 high.
                           oId.Height = SupExtDatabase.ActDbs.Textsize * 0.25
                           oId.HorizontalMode = TextHorizontalMode.TextCenter
                           oId.VerticalMode = TextVerticalMode.TextVerticalMid
                           ' With middle-center justification the text is positioned by
                           ' AlignmentPoint, and Process compares that point exactly against
                           ' section vertices, which is why the pick is snapped to an endpoint.
                           oId.AlignmentPoint = rPnt.Value

                           acBlkTblRec.AppendEntity(oId)

                           acTrans.AddNewlyCreatedDBObject(oId, True)

                           acTrans.Commit()
                        End Using

                        i += 1
                     Else
                        Exit Do
                     End If

                  Loop

                  '## RESET OSMODE, etc
                  Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("OSMODE", iOsnap)

               End If

            Case "INTERVAL"

               '## PROMPT DOUBLE PARAMS
               Dim pFzn As New PromptDoubleOptions(vbCrLf & "DS> Interval Value:")
               ' The current interval is the default, so pressing Enter keeps it.
               pFzn.DefaultValue = dSectSta

               Dim rFzn As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pFzn)

               If rFzn.Status = PromptStatus.OK Then
                  dSectSta = rFzn.Value
                  ' Only the registry value has any later effect, since the command ends once this
                  ' option is handled.
                  GenRegistry.RegPutValue("C3DTools", "SurCnvSec", "IntOpt", rFzn.Value)
               End If

            Case "PROCESS"

               '## ALIGNMENT NAME
               Dim oAliInfo As Alignments.AlignInfo = Alignments.SelectAlignment

               ' Nothing is done unless an alignment was chosen; its horizontal geometry turns
               ' station and offset into plan coordinates below.
               If oAliInfo.HorOid.IsValid Then

                  '## ENTITIES & FILTER
                  SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Section Polylines, Break & Tag Annotation  ...")
                  Dim aTypValObj As New List(Of TypedValue)
                  ' The filter admits only TEXT (break labels), MTEXT (tags) and LWPOLYLINE
                  ' (sections), which is what lets everything else be cast to Polyline later.
                  aTypValObj.Add(New TypedValue(CInt(DxfCode.Start), "LWPOLYLINE,MTEXT,TEXT"))

                  Dim oEntFilter As New SelectionFilter(aTypValObj.ToArray)
                  Dim rEnts As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(oEntFilter)

                  If rEnts.Status = PromptStatus.OK Then
                     Dim pOpt As New PromptDoubleOptions(vbCrLf & "DS> Exaggeration:")
                     ' Vertical offsets are divided by this value; the default 1 keeps section
                     ' heights as drawn.
                     pOpt.DefaultValue = 1

                     Dim rOpt As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pOpt)

                     If rOpt.Status = PromptStatus.OK Then
                        Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                           Dim acBlkTblRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                           '## PROCESS OBJECT
                           Dim oSectPlins As New List(Of ObjectId)
                           ' Layer of the first break label seen for each ID; the plan polyline
                           ' built for that ID goes on this layer.
                           Dim dictTagIds As New Dictionary(Of String, ObjectId)
                           ' Maps each break label's exact 2D position to its ID; two labels at an
                           ' identical point make Add throw, ending the command without a commit.
                           Dim dictPlnPnts As New Dictionary(Of Point2d, String)
                           ' Maps each tag's insertion point to its station (X) and elevation (Y);
                           ' two tags at the same point would also make Add throw.
                           Dim dictTagSta As New Dictionary(Of Point3d, Point2d)
                           ' For each break ID, plan points keyed by station; the sorted keys
                           ' order that ID's plan polyline by station.
                           Dim dictTagPoly As New Dictionary(Of String, SortedDictionary(Of Double, Point3d))

                           For Each sEntOid In rEnts.Value.GetObjectIds

                              Dim oEntOid As ObjectId = sEntOid
                              Dim oEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CType(oEntOid.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)

                              If TypeOf oEnt Is DBText Then
                                 Dim oDBText As DBText = CType(oEnt, DBText)
                                 dictPlnPnts.Add(SupExtPoint3d.To2D(oDBText.AlignmentPoint), oDBText.TextString)

                                 ' Labels sharing an ID feed one polyline; only the first
                                 ' occurrence creates its entry and fixes its layer.
                                 If Not dictTagPoly.ContainsKey(oDBText.TextString) Then
                                    dictTagIds.Add(oDBText.TextString, oDBText.LayerId)
                                    dictTagPoly.Add(oDBText.TextString, New SortedDictionary(Of Double, Point3d))
                                 End If

                              ElseIf TypeOf oEnt Is MText Then
                                 Dim oMText As MText = CType(oEnt, MText)

                                 ' Tag text is split at carriage returns, the first piece read as
                                 ' station and the second as elevation, matching the two
                                 ' paragraphs Tag writes; an MText with fewer than two lines makes
                                 ' Item(1) throw.
                                 Dim sTextSplit As New List(Of String)(oMText.Text.Split(Chr(13)))
                                 Dim sta As Double = GenStrings.ToDouble(sTextSplit.Item(0))
                                 Dim ele As Double = GenStrings.ToDouble(sTextSplit.Item(1))
                                 Dim pntSec3d As New Point3d(oMText.Location.X, oMText.Location.Y, ele)
                                 dictTagSta.Add(oMText.Location, New Point2d(sta, ele))

                              Else
                                 oSectPlins.Add(oEntOid)
                              End If

                           Next

                           '## POLY SECTIONS TO PLAN
                           If dictTagSta.Count > 0 Then
                              ' Sections are converted only when at least one tag was selected,
                              ' since each section takes its station and elevation from a tag.
                              For Each oSectOid In oSectPlins

                                 Dim oSectPoly As Polyline = CType(oSectOid.GetObject(OpenMode.ForRead), Polyline)
                                 ' The center of the polyline's extents is the point used to pair
                                 ' the section with a tag.
                                 Dim oSectPolyCen As Point3d = SupExtExtents3d.Center(oSectPoly.GeometricExtents)

                                 Dim pntPlins As New List(Of Point2d)

                                 '## MATCH TAG POINT WITH DISTANCE
                                 Dim dTagSta As Double = 0
                                 Dim dTagEle As Double = 0
                                 Dim ptOrigin3d As New Point3d
                                 ' Starting at Double.MaxValue makes the first tag tested the
                                 ' initial nearest; the strict comparison keeps the earlier tag on
                                 ' ties, so each section gets the closest tag.
                                 Dim dOriginDist As Double = Double.MaxValue

                                 For Each kvItem In dictTagSta
                                    Dim dDist As Double = SupExtMath.Distance(oSectPolyCen, kvItem.Key, False)
                                    If dDist < dOriginDist Then
                                       dTagSta = kvItem.Value.X
                                       dTagEle = kvItem.Value.Y
                                       ptOrigin3d = kvItem.Key
                                       dOriginDist = dDist
                                    End If
                                 Next

                                 '## PROCESS TO PLAN
                                 Dim pnts3dPlan As New List(Of Point3d)

                                 ' Vertex X minus tag X becomes the offset from the alignment at
                                 ' the tag's station. Example: tag at (1000, 500) reading 120 and
                                 ' 35, exaggeration 5, vertex at (1012, 510): offset 12, elevation
                                 ' 35 + 10 / 5 = 37.
                                 For i As Integer = 0 To oSectPoly.NumberOfVertices - 1

                                    '## GET PLAN POINT
                                    Dim pnt3d As Point2d = oSectPoly.GetPoint2dAt(i)
                                    Dim xDelta As Double = pnt3d.X - ptOrigin3d.X
                                    ' The vertical offset from the tag point is divided by the
                                    ' exaggeration value. Example: a vertex 3 units above the tag
                                    ' with exaggeration 1 ends up 3 above the tag elevation.
                                    Dim yDelta As Double = (pnt3d.Y - ptOrigin3d.Y) / rOpt.Value

                                    '## SECTION ELEVATION
                                    Dim xStaPln As Double = dTagEle + yDelta

                                    '## ALIGNMENT LOCATION
                                    Dim out_Northing As Double
                                    Dim out_Easting As Double

                                    ' When PointLocation does not return True the vertex is
                                    ' dropped from both the section and the break polylines.
                                    If Alignments.PointLocation(oAliInfo.HorOid, dTagSta, xDelta, out_Northing, out_Easting) = True Then
                                       pnts3dPlan.Add(New Point3d(out_Easting, out_Northing, xStaPln))

                                       '## TAG POLYLINE
                                       If dictPlnPnts.ContainsKey(pnt3d) Then

                                          Dim sId As String = dictPlnPnts.Item(pnt3d)
                                          Dim dictPly As SortedDictionary(Of Double, Point3d) = dictTagPoly.Item(sId)

                                          ' One point per station and ID: when two sections with
                                          ' the same tag station meet the same ID, the first
                                          ' processed is kept.
                                          If Not dictPly.ContainsKey(dTagSta) Then
                                             dictPly.Add(dTagSta, New Point3d(out_Easting, out_Northing, xStaPln))
                                          End If

                                          dictTagPoly.Item(sId) = dictPly

                                       End If
                                    End If

                                 Next

                                 '## POLY3D SECTION PLAN
                                 Using acPly3D As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(pnts3dPlan), False)
                                    acPly3D.SetDatabaseDefaults()
                                    ' The plan polyline takes the section polyline's entity
                                    ' properties, such as layer and color.
                                    acPly3D.SetPropertiesFrom(oSectPoly)

                                    acBlkTblRec.AppendEntity(acPly3D)

                                    acTrans.AddNewlyCreatedDBObject(acPly3D, True)
                                 End Using

                              Next

                              '## POLY3D TAG PLAN
                              For Each kvItem In dictTagPoly
                                 ' Each break ID yields one 3D polyline whose vertices run in
                                 ' ascending station order, linking the same labeled point across
                                 ' successive sections.
                                 Dim pnts3dCol As SortedDictionary(Of Double, Point3d) = kvItem.Value

                                 Dim pnts3dPlan As New List(Of Point3d)
                                 For Each kvPnt3d In pnts3dCol
                                    pnts3dPlan.Add(kvPnt3d.Value)
                                 Next

                                 Using acPly3D As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(pnts3dPlan), False)
                                    acPly3D.SetDatabaseDefaults()
                                    ' Placed on the layer of the first label that carried this ID.
                                    acPly3D.LayerId = dictTagIds.Item(kvItem.Key)

                                    acBlkTblRec.AppendEntity(acPly3D)

                                    acTrans.AddNewlyCreatedDBObject(acPly3D, True)
                                 End Using

                              Next

                           Else
                              ' With no tags nothing is drawn, though the transaction below is
                              ' still committed.
                              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error: No Tag Mtext Objects Selected !!!", True)
                           End If

                           acTrans.Commit()
                        End Using
                     End If

                  End If

               End If

            Case "TAG"

               ' Each pass places one tag; a non-OK result at any of the three prompts ends the
               ' loop, and tags already placed stay.
               Do

                  '## PROMPT AND TRANSFORM
                  Dim pOpt As New PromptPointOptions(vbCrLf & "DS> Mark Point:")
                  Dim rPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(pOpt)

                  If rPnt.Status = PromptStatus.OK Then
                     Dim pOpt1 As New PromptDoubleOptions(vbCrLf & "DS> Station Value:")
                     ' Defaults start at zero on every run and afterwards follow the previous tag.
                     pOpt1.DefaultValue = dInitSta
                     pOpt1.UseDefaultValue = True

                     Dim rSta As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pOpt1)

                     If rSta.Status = PromptStatus.OK Then
                        Dim pOpt2 As New PromptDoubleOptions(vbCrLf & "DS> Elevation Value:")
                        pOpt2.DefaultValue = dInitEle
                        pOpt2.UseDefaultValue = True

                        Dim rEle As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pOpt2)

                        If rEle.Status = PromptStatus.OK Then
                           Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                              Dim acBlkTblRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                              Dim oMText As New MText
                              oMText.SetDatabaseDefaults()
                              ' Station and elevation are written as two paragraphs joined by \P,
                              ' the layout Process splits back into numbers.
                              oMText.Contents = rSta.Value.ToString & "\P" & rEle.Value.ToString
                              oMText.Attachment = AttachmentPoint.MiddleCenter
                              oMText.Location = rPnt.Value
                              oMText.Width = 0

                              acBlkTblRec.AppendEntity(oMText)

                              acTrans.AddNewlyCreatedDBObject(oMText, True)

                              acTrans.Commit()
                           End Using

                           dInitEle = rEle.Value
                           ' The next station default is this station plus the interval, e.g.
                           ' interval 100 and station 1200 give 1300 next, while elevation simply
                           ' repeats.
                           dInitSta = rSta.Value + dSectSta
                        Else
                           Exit Do
                        End If

                     Else
                        Exit Do
                     End If

                  Else
                     Exit Do
                  End If

               Loop

            Case Else

         End Select

      End If

   End Sub

#End Region

End Module
