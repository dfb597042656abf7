' Lets the user change TIN surface vertex elevations in one of two ways: every vertex inside a
' picked object is set to, or raised by, one value, or the vertices inside a picked window get
' temporary MText tags that are picked one by one to set each vertex. The surface is chosen first,
' then the method. The method and the absolute/relative choice are stored in the registry under
' the "SurPntEdt" section and come back as prompt defaults next time. Only the TIN branches touch
' the surface, so other surface types are left unchanged.
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports TorneTix.GlobalDeclarations

Imports DotNetSupp.DataTables
Imports DotNetSupp.AcEdDataTypeEx
Imports DotNetSupp.ApplicationEx
Imports DotNetSupp.CoordinateSystem3dEx
Imports DotNetSupp.ColorEx
Imports DotNetSupp.DBObjectCollectionEx
Imports DotNetSupp.CivilDocumentEx
Imports DotNetSupp.DoubleCollectionEx
Imports DotNetSupp.EntityEx
Imports DotNetSupp.DBObjectEx
Imports DotNetSupp.DocumentEx
Imports DotNetSupp.EditorEx
Imports DotNetSupp.ExtentsEx
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.LayoutEx
Imports DotNetSupp.Matrix3dEx
Imports DotNetSupp.ObjectIdCollectionEx
Imports DotNetSupp.StringEx
Imports DotNetSupp.TransactionManagerEx
Imports DotNetSupp.RXClass
Imports DotNetSupp.SelectionSet
Imports DotNetSupp.SelectionSetFilter
Imports DotNetSupp.SelSetResult
Imports DotNetSupp.TinSurfaceEx
Imports DotNetSupp.Point3dEx
Imports DotNetSupp.Point2dEx
Imports DotNetSupp.Point3dCollectionEx
Imports DotNetSupp.VectorEx
Imports DotNetSupp.Vector3dEx
Imports DotNetSupp.BlockTableEx
Imports DotNetSupp.BlockTableRecordEx
Imports DotNetSupp.MTextEx
Imports DotNetSupp.UnitsEx
Imports DotNetSupp.IO_DirectoryInfo
Imports DotNetSupp.IO_FileInfo

Imports System.IO.File

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports System.Math

Imports Autodesk.Civil.ApplicationServices

Partial Public Module SurCmdUtils

    Public Sub PointEdit()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' The surface pick runs in its own short transaction. SurInfo keeps the surface's ObjectId
        ' and type string, and every later stage reopens the surface from these.
        Dim SurInfo As New Surfaces.SurfaceInfo
        Dim Sct As String = "SurPntEdt"

        Using ActTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Surface ...", True)
            SurInfo = Surfaces.EditorSelect()
            ActTrans.Commit()
        End Using

        ' When ValRes is false, the pick did not give a usable surface, and the command ends with
        ' nothing changed.
        If SurInfo.ValRes Then

            'select method
            Dim ModeOptions As New Autodesk.AutoCAD.EditorInput.PromptKeywordOptions(vbCrLf & "DS> Method:")
            ModeOptions.Keywords.Add("Boundary")
            ModeOptions.Keywords.Add("Tags")
            ' Falls back to "Boundary" when the registry holds no earlier choice.
            ModeOptions.Keywords.Default = GenRegistry.RegGetValue("C3DTools", Sct, "MthOpt", "Boundary")
            Dim ModeResult As Autodesk.AutoCAD.EditorInput.PromptResult = SupExtEditor.ActEdt.GetKeywords(ModeOptions)
            ' OK also covers Enter accepting the default keyword, and StringResult then holds that
            ' default.
            If ModeResult.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Or ModeResult.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Keyword Then

                ' Stored as soon as it is chosen, so the method is remembered even if a later
                ' prompt is cancelled.
                GenRegistry.RegPutValue("C3DTools", Sct, "MthOpt", ModeResult.StringResult)

                Select Case ModeResult.StringResult

                    Case "Boundary"

                        Dim EntOptions As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbCrLf & "DS> Closed Object:")
                        Dim Filter As New List(Of TypedValue)
                        Filter.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
                        Dim EntResult As Autodesk.AutoCAD.EditorInput.PromptEntityResult = SupExtEditor.ActEdt.GetEntity(EntOptions)
                        If EntResult.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then

                            Dim ModeOptions2 As New Autodesk.AutoCAD.EditorInput.PromptKeywordOptions(vbCrLf & "DS> Change:")
                            ModeOptions2.Keywords.Add("Absolute")
                            ModeOptions2.Keywords.Add("Relative")
                            ' Defaults to "Absolute" when nothing is stored yet.
                            ModeOptions2.Keywords.Default = GenRegistry.RegGetValue("C3DTools", Sct, "VerOpt", "Absolute")
                            Dim ModeResult2 As Autodesk.AutoCAD.EditorInput.PromptResult = SupExtEditor.ActEdt.GetKeywords(ModeOptions2)
                            If ModeResult2.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Or ModeResult2.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Keyword Then

                                Using ActTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    Dim Mult As Integer = IIf(ModeResult2.StringResult = "Absolute", 1, -1)
                                    Dim Ent As Entity = EntResult.ObjectId.GetObject(OpenMode.ForRead)
                                    ' The entity's points form the border polygon that
                                    ' GetVerticesInsideBorder later uses to collect surface
                                    ' vertices.
                                    Dim Points As List(Of Point3d) = SupExtEntity.Points(Ent, -1.0)
                                    Dim ExtOfEnt As Extents3d = SupExtPoint3d.Extents(Points)
                                    Dim ValOptions As New Autodesk.AutoCAD.EditorInput.PromptDoubleOptions(vbCrLf & "DS> " & ModeResult2.StringResult & " Value:")
                                    ' Offers the picked object's own elevation as the default. For
                                    ' example, a polyline at elevation 105.0 proposes 105.0, which
                                    ' suits an absolute change.
                                    ValOptions.DefaultValue = SupExtEntity.GetElevation(Ent)
                                    Dim ValResult As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(ValOptions)
                                    If ValResult.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then

                                        ' Unlike the method choice, this is saved only after a
                                        ' value has been accepted.
                                        GenRegistry.RegPutValue("C3DTools", Sct, "VerOpt", ModeResult2.StringResult)

                                        Dim SurLev As Double = 0

                                        If SurInfo.SurTyp = "TIN" Then

                                            ' Opened for write in the same transaction as the
                                            ' border entity, so the vertex edits commit together
                                            ' with it.
                                            Dim TinSur As TinSurface = SurInfo.ObjOid.GetObject(OpenMode.ForWrite)
                                            Dim SurPnts As TinSurfaceVertex() = TinSur.GetVerticesInsideBorder(SupExtPntCollection.ToCollection(Points))
                                            Select Case ModeResult2.StringResult
                                                ' Absolute sets every vertex found to the value.
                                                ' Relative adds it instead: vertices at 10.0 and
                                                ' 12.5 with a value of -0.5 end at 9.5 and 12.0.
                                                Case "Absolute"
                                                    TinSur.SetVerticesElevation(SurPnts, ValResult.Value)
                                                Case "Relative"
                                                    TinSur.RaiseVertices(SurPnts, ValResult.Value)
                                            End Select

                                        ElseIf SurInfo.SurTyp = "GRD" Then

                                        End If

                                    End If
                                    ' Commits even when the value prompt was cancelled, and in
                                    ' that case nothing has been modified.
                                    ActTrans.Commit()
                                End Using
                                ' Regenerates the drawing so the surface shows its new elevations.
                                SupExtEditor.ActEdt.Regen()

                            End If
                        End If

                    Case "Tags"

                        Dim FirstOptions As New PromptPointOptions(vbCrLf & "DS> First Corner:")
                        Dim FirstResult As PromptPointResult = SupExtEditor.ActEdt.GetPoint(FirstOptions)
                        If FirstResult.Status = PromptStatus.OK Then

                            ' The corner prompt rubber-bands a rectangle from the first point.
                            Dim SecondOptions As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", FirstResult.Value)
                            Dim SecondResult As PromptPointResult = SupExtEditor.ActEdt.GetCorner(SecondOptions)
                            If SecondResult.Status = PromptStatus.OK Then

                                ' Extents3d orders the two corners itself, so picks at (10,20) and
                                ' then (0,5) still give min (0,5) and max (10,20).
                                Dim ExtOfPnts As New Extents3d
                                ExtOfPnts.AddPoint(FirstResult.Value)
                                ExtOfPnts.AddPoint(SecondResult.Value)
                                Dim SurSpts As New List(Of Point3d)
                                Using actTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    If SurInfo.SurTyp = "TIN" Then

                                        Dim TinSur As TinSurface = SurInfo.ObjOid.GetObject(OpenMode.ForRead)
                                        ' The extents' 2D corner points form a rectangular border.
                                        ' Each vertex it returns is then checked once more against
                                        ' the window with Encloses.
                                        Dim SurPnts As TinSurfaceVertex() = TinSur.GetVerticesInsideBorder(SupExtPntCollection.ToCollection(SupExtExtents3d.Points2D(ExtOfPnts)))
                                        For Each SurPnt As TinSurfaceVertex In SurPnts
                                            If SupExtExtents3d.Encloses(ExtOfPnts, SurPnt.Location, True) Then
                                                ' Only the Point3d locations are kept, so the
                                                ' surface does not need to stay open once this
                                                ' transaction commits.
                                                SurSpts.Add(SurPnt.Location)
                                            End If
                                        Next

                                    End If
                                    actTrans.Commit()
                                End Using

                                Dim OidOfTags As New List(Of ObjectId)
                                ' LUPREC is read once and sets the decimal places for both the
                                ' first tag text and every edited text.
                                Dim PrevLUPREC As Integer = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("LUPREC")
                                Using actTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    Dim CurMspRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                                    For Each SurPnt As Point3d In SurSpts
                                        Using NewText As MText = New MText
                                            NewText.SetDatabaseDefaults()
                                            NewText.Location = SurPnt
                                            ' The Z value becomes the text with format "F" plus
                                            ' LUPREC. For example, LUPREC 2 and Z 123.456 give
                                            ' "123.46".
                                            NewText.Contents = SurPnt.Z.ToString("F" & PrevLUPREC.ToString)
                                            CurMspRec.AppendEntity(NewText)
                                            actTrans.AddNewlyCreatedDBObject(NewText, True)
                                            ' The ids are collected so every tag created here can
                                            ' be erased once editing ends.
                                            OidOfTags.Add(NewText.ObjectId)
                                        End Using
                                    Next
                                    actTrans.Commit()
                                End Using

                                ' Runs until a tag prompt ends with any status other than OK.
                                Dim Finsh As Boolean = False
                                While Not Finsh
                                    Dim EntOptions As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbLf & "DS> Select Tag:")
                                    EntOptions.SetRejectMessage("DS> Selected Object Was Not Mtext !!!")
                                    EntOptions.AddAllowedClass(GetType(MText), True)
                                    ' AllowNone lets Enter return a non-OK status, which ends the
                                    ' loop just like a cancel does.
                                    EntOptions.AllowNone = True
                                    Dim EntResult As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(EntOptions)
                                    If EntResult.Status = PromptStatus.OK Then

                                        Using actTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                            Dim EntMtx As MText = EntResult.ObjectId.GetObject(OpenMode.ForWrite)
                                            Dim ValOptions As New PromptDoubleOptions(vbCrLf & "DS> New Elevation:")
                                            ' The default is the tag's Z, which is the vertex
                                            ' elevation at the moment the tag was placed.
                                            ValOptions.DefaultValue = EntMtx.Location.Z
                                            Dim ValResult As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(ValOptions)
                                            If ValResult.Status = PromptStatus.OK Then

                                                ' The tag text is rewritten with the same precision,
                                                ' so the tag shows the new elevation until the tags
                                                ' are erased.
                                                EntMtx.Contents = ValResult.Value.ToString("F" & PrevLUPREC.ToString)
                                                SupExtPoint3d.SetElevAbsolute(EntMtx.Location, ValResult.Value)
                                                If SurInfo.SurTyp = "TIN" Then
                                                    Dim TinSur As TinSurface = SurInfo.ObjOid.GetObject(OpenMode.ForWrite)
                                                    ' The vertex is found from the tag's X and Y only.
                                                    ' The tag's Z plays no part in finding it.
                                                    Dim SurVer As TinSurfaceVertex = TinSur.FindVertexAtXY(EntMtx.Location.X, EntMtx.Location.Y)
                                                    TinSur.SetVertexElevation(SurVer, ValResult.Value)
                                                End If

                                            End If
                                            ' Each edit commits on its own, so earlier edits are
                                            ' kept if a later pick is cancelled.
                                            actTrans.Commit()
                                        End Using
                                    Else
                                        Finsh = True
                                    End If
                                End While

                                Using actTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    ' Erases every tag created above, including tags that were
                                    ' never picked. The changed elevations remain only in the
                                    ' surface.
                                    SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, OidOfTags)
                                    actTrans.Commit()
                                End Using

                                ' Regenerates the drawing so the removed tags and the edited
                                ' surface are both shown.
                                SupExtEditor.ActEdt.Regen()

                            End If

                        End If

                End Select

            End If
        End If

    End Sub

End Module
