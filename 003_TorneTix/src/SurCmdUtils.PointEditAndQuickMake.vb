' Provides two interactive Civil 3D surface commands. PointEdit asks for a surface and then runs
' one of two modes. In Boundary mode, it sets or raises the TIN vertices inside a picked closed
' object. In Tags mode, it places temporary MText elevation labels on vertices inside a window,
' lets the user pick labels one at a time to change single vertex elevations, and then erases the
' labels. QuickMake gathers points from selected entities, optionally replaces each Z with a value
' derived from how many neighbours lie within a radius, and builds a new TIN surface from the
' result. Both commands save their last keyword and value choices in the registry under "C3DTools"
' and a command-specific section, and use them as the next prompt defaults.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.Runtime

Imports System.Exception
Imports System.Reflection
Imports System.Math
Imports System.Array
Imports System.IO

Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices

Partial Public Module SurCmdUtils

#Region "SurfaceCollection"

#Region "PointEdit"
    Public Sub PointEdit()

        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        ' Registry section for PointEdit. The Method ("MthOpt") and Change ("VerOpt") keywords are
        ' stored here and read back as defaults.
        Const CNS1 As String = "SurPntEdt"

        Dim TynSur As New Surfaces.SurfaceInfo

        ' The surface is only chosen inside this short transaction. Later steps reopen it through
        ' TynSur.ObjOid in their own transactions, so TynSur must carry ValRes, SurTyp and ObjOid
        ' out of this block.
        Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Select Surface ...", True)
            TynSur = Surfaces.EditorSelect()
            tr.Commit()
        End Using

        ' When ValRes is False, the command ends without any further prompt.
        If TynSur.ValRes = True Then

            Dim PrtKey1 As New PromptKeywordOptions(vbCrLf & "DS> Method:")
            PrtKey1.Keywords.Add("Boundary")
            PrtKey1.Keywords.Add("Tags")
            ' Falls back to "Boundary" when no choice has been stored yet.
            PrtKey1.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", CNS1, "MthOpt", "Boundary")

            Dim PrtRes1 As PromptResult = SupExtEditor.ActEdt().GetKeywords(PrtKey1)

            ' Both statuses are accepted, so the prompt's default keyword and an explicit keyword
            ' both count as a choice.
            If PrtRes1.Status = PromptStatus.OK Or PrtRes1.Status = PromptStatus.Keyword Then

                ' The method is saved before any further input. A cancel later in the command
                ' still leaves this choice as the next default.
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", CNS1, "MthOpt", PrtRes1.StringResult)

                Select Case PrtRes1.StringResult

                    Case "Boundary"

                        Const CNS2 As String = vbCrLf & "DS> Closed Object:"

                        Dim ObjOps1 As New PromptEntityOptions(CNS2)

                        Dim TypAry1 As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)

                        ' The list of DXF names is not passed to GetEntity as a filter. It is
                        ' split on commas below and compared with the picked object's DXF class
                        ' name, so picking any other type silently ends the command.
                        TypAry1.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))

                        Dim ObjRes1 As PromptEntityResult = SupExtEditor.ActEdt().GetEntity(ObjOps1)

                        If ObjRes1.Status = PromptStatus.OK AndAlso Array.IndexOf(CStr(TypAry1(0).Value).Split(","c), ObjRes1.ObjectId.ObjectClass.DxfName) >= 0 Then


                            Dim PrtKey4 As New PromptKeywordOptions(vbCrLf & "DS> Change:")
                            PrtKey4.Keywords.Add("Absolute")
                            PrtKey4.Keywords.Add("Relative")
                            PrtKey4.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", CNS1, "VerOpt", "Absolute")

                            Dim PrtRes4 As PromptResult = SupExtEditor.ActEdt().GetKeywords(PrtKey4)

                            Dim RepSgn As Integer

                            If PrtRes4.Status = PromptStatus.OK Or PrtRes4.Status = PromptStatus.Keyword Then

                                Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

                                    RepSgn = IIf(PrtRes4.StringResult = "Absolute", 1, -1)

                                    Dim ObjEnt1 As Autodesk.AutoCAD.DatabaseServices.Entity = ObjRes1.ObjectId.GetObject(OpenMode.ForRead)
                                    Dim ObjPnts As List(Of Point3d) = SupExtEntity.Points(ObjEnt1, -1.0)
                                    Dim ObjExt3d As Extents3d = SupExtPoint3d.Extents(ObjPnts)

                                    Dim PrtDbo5 As New PromptDoubleOptions(vbCrLf & "DS> " & PrtRes4.StringResult & " Value:")
                                    ' The offered default is the picked object's elevation as
                                    ' reported by SupExtEntity.GetElevation, whether the mode is
                                    ' Absolute or Relative.
                                    PrtDbo5.DefaultValue = SupExtEntity.GetElevation(ObjEnt1)

                                    Dim PrtDbr5 As PromptDoubleResult = SupExtEditor.ActEdt().GetDouble(PrtDbo5)

                                    If PrtDbr5.Status = PromptStatus.OK Then

                                        ' The Change keyword is stored only once a value has been
                                        ' accepted, so cancelling the value prompt keeps the
                                        ' previous default.
                                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", CNS1, "VerOpt", PrtRes4.StringResult)

                                        Dim RepSet As Double = 0.0#

                                        If TynSur.SurTyp = "TIN" Then

                                            Dim TinSur1 As TinSurface = TynSur.ObjOid.GetObject(OpenMode.ForWrite)
                                            ' The points taken from the closed object serve as the
                                            ' border polygon, and only TIN vertices inside it are
                                            ' returned.
                                            Dim TinVer1 As TinSurfaceVertex() = TinSur1.GetVerticesInsideBorder(SupExtPntCollection.ToCollection(ObjPnts))

                                            Select Case PrtRes4.StringResult

                                                Case "Absolute"

                                                    ' Absolute gives every selected vertex the same
                                                    ' elevation. For example, with a value of 250.0, all
                                                    ' of them end at Z = 250.0.
                                                    TinSur1.SetVerticesElevation(TinVer1, PrtDbr5.Value)

                                                Case "Relative"


                                                    ' Relative adds the value to each vertex's own
                                                    ' elevation. For example, with a value of 2.5,
                                                    ' vertices at 100 and 104 become 102.5 and 106.5.
                                                    TinSur1.RaiseVertices(TinVer1, PrtDbr5.Value)


                                            End Select

                                        ElseIf TynSur.SurTyp = "GRD" Then
                                            ' For grid surfaces, only a debug line is written, and
                                            ' the surface is left unchanged.
                                            Debug.Print("Grid: " & vbTab & PrtRes4.StringResult)
                                        End If
                                    End If
                                    ' The commit runs even when the value prompt was cancelled. In
                                    ' that case, nothing has been modified.
                                    tr.Commit()
                                End Using
                                ' Regenerates the drawing so the edited surface is redrawn.
                                SupExtEditor.ActEdt().Regen()
                            End If
                        End If

                    Case "Tags"

                        Dim PrtPnts As New PromptPointOptions(vbCrLf & "DS> First Corner:")

                        Dim PntRes1 As PromptPointResult = SupExtEditor.ActEdt().GetPoint(PrtPnts)

                        If PntRes1.Status = PromptStatus.OK Then

                            Dim PtrCorn As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", PntRes1.Value)

                            Dim PntRes2 As PromptPointResult = SupExtEditor.ActEdt().GetCorner(PtrCorn)

                            If PntRes2.Status = PromptStatus.OK Then

                                ' Adding both corners to empty extents orders the coordinates,
                                ' whichever way the window was dragged. For example, corners
                                ' (10,5) and (2,8) give min (2,5) and max (10,8).
                                Dim SurExt3d As New Extents3d()
                                SurExt3d.AddPoint(PntRes1.Value)
                                SurExt3d.AddPoint(PntRes2.Value)

                                Dim TagPnts As New List(Of Point3d)

                                Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

                                    If TynSur.SurTyp = "TIN" Then

                                        Dim TinSur1 As TinSurface = TynSur.ObjOid.GetObject(OpenMode.ForRead)
                                        ' The rectangle's 2D corner points form the border. Each
                                        ' returned vertex is tested again against the extents
                                        ' before it is tagged.
                                        Dim TinVer1 As TinSurfaceVertex() = TinSur1.GetVerticesInsideBorder(SupExtPntCollection.ToCollection(SupExtExtents3d.Points2D(SurExt3d)))

                                        For Each TinVer As TinSurfaceVertex In TinVer1
                                            If SupExtExtents3d.Encloses(SurExt3d, TinVer.Location, True) = True Then TagPnts.Add(TinVer.Location)
                                        Next

                                    End If

                                    tr.Commit()

                                End Using

                                ' Collects the ids of the tags created here so that all of them
                                ' can be erased once editing ends.
                                Dim TxtIds As New List(Of ObjectId)

                                ' LUPREC sets the number of decimals in the tag text. For example,
                                ' with LUPREC = 3 the format is "F3", so 12.34567 is shown as
                                ' "12.346".
                                Dim LupVal As Integer = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("LUPREC")

                                Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

                                    Dim BtrMod1 As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)
                                    For Each TagPnt As Point3d In TagPnts
                                        Using Mtx1 As MText = New MText()
                                            Mtx1.SetDatabaseDefaults()
                                            ' Each tag sits exactly at its vertex location. The
                                            ' later XY lookup relies on this to find the vertex
                                            ' again from the tag.
                                            Mtx1.Location = TagPnt
                                            Mtx1.Contents = TagPnt.Z.ToString("F" & LupVal.ToString)
                                            BtrMod1.AppendEntity(Mtx1)
                                            tr.AddNewlyCreatedDBObject(Mtx1, True)
                                            ' The ObjectId is valid here because the MText has
                                            ' already been appended to model space.
                                            TxtIds.Add(Mtx1.ObjectId)
                                        End Using
                                    Next
                                    tr.Commit()

                                End Using

                                ' The loop repeats until a pick returns any status other than OK.
                                ' Because AllowNone is set, pressing Enter ends editing without
                                ' cancelling the command.
                                Dim SelQit As Boolean = False

                                While SelQit = False

                                    Dim ObjOps1 As New PromptEntityOptions(vbLf & "DS> Select Tag:")
                                    ObjOps1.SetRejectMessage("DS> Selected Object Was Not Mtext !!!")
                                    ObjOps1.AddAllowedClass(GetType(MText), True)
                                    ObjOps1.AllowNone = True

                                    Dim ObjRes1 As PromptEntityResult = SupExtEditor.ActEdt().GetEntity(ObjOps1)

                                    If ObjRes1.Status = PromptStatus.OK Then

                                        Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

                                            ' Any MText is accepted, not only the tags created
                                            ' above. Its location alone decides which vertex is
                                            ' looked up.
                                            Dim TagTxt1 As MText = ObjRes1.ObjectId.GetObject(OpenMode.ForWrite)

                                            Dim PrtDbo1 As New PromptDoubleOptions(vbCrLf & "DS> New Elevation:")
                                            ' The default offered is the tag's own Z, which for a
                                            ' new tag equals the vertex elevation.
                                            PrtDbo1.DefaultValue = TagTxt1.Location.Z
                                            Dim PrtDbr1 As PromptDoubleResult = SupExtEditor.ActEdt().GetDouble(PrtDbo1)

                                            If PrtDbr1.Status = PromptStatus.OK Then
                                                ' The label is rewritten with the same LUPREC
                                                ' precision, so it shows the new elevation.
                                                TagTxt1.Contents = PrtDbr1.Value.ToString("F" & LupVal.ToString)
                                                SupExtPoint3d.SetElevAbsolute(TagTxt1.Location, PrtDbr1.Value)

                                                If TynSur.SurTyp = "TIN" Then

                                                    Dim TinSur1 As TinSurface = TynSur.ObjOid.GetObject(OpenMode.ForWrite)

                                                    ' The vertex is found from the tag's X and Y only. A
                                                    ' tag placed at a vertex resolves back to that same
                                                    ' vertex.
                                                    Dim TinVer1 As TinSurfaceVertex = TinSur1.FindVertexAtXY(TagTxt1.Location.X, TagTxt1.Location.Y)

                                                    TinSur1.SetVertexElevation(TinVer1, PrtDbr1.Value)

                                                End If

                                            End If
                                            ' Each pick gets its own committed transaction, so
                                            ' every edit is stored before the next pick.
                                            tr.Commit()
                                        End Using

                                    Else

                                        SelQit = True

                                    End If

                                End While

                                ' Removes every tag created in this run. Tags exist only during
                                ' editing and leave nothing in the drawing.
                                Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

                                    SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs(), TxtIds)

                                    tr.Commit()

                                End Using

                                SupExtEditor.ActEdt().Regen()

                            End If
                        End If

                End Select

            End If
        End If

    End Sub
#End Region

#Region "QuickMake"
    Public Sub QuickMake()

        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        ' Registry section for QuickMake. It holds the Option keyword ("PriOpt"), the search
        ' radius ("DenRad") and the elevation factor ("DenOpt").
        Const CNS1 As String = "SurQuiMak"

        Dim TypAry1 As New List(Of TypedValue)
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Select Surface Objects ...", True)
        ' A start filter of "*" admits any entity type into the selection.
        TypAry1.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "*"))
        Dim SelAry1 As New SelectionFilter(TypAry1.ToArray)

        Dim SelRes1 As PromptSelectionResult = SupExtEditor.ActEdt().GetSelection(SelAry1)

        ' The command proceeds whenever the selection result holds a selection set. It tests that
        ' value instead of checking the prompt status.
        If Not SelRes1.Value Is Nothing Then

            Dim PrtKey1 As New PromptKeywordOptions(vbLf & "DS> Option:")
            PrtKey1.Keywords.Add("Density")
            PrtKey1.Keywords.Add("Standard")
            ' Falls back to "Standard" when no choice has been stored yet.
            PrtKey1.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", CNS1, "PriOpt", "Standard")
            Dim PrtRes1 As PromptResult = SupExtEditor.ActEdt().GetKeywords(PrtKey1)

            ' Only an OK status continues here.
            If PrtRes1.Status = PromptStatus.OK Then

                Dim SurPnts1 As New List(Of Point3d)

                DotNetSupp.GenRegistry.RegPutValue("C3DTools", CNS1, "PriOpt", PrtRes1.StringResult)

                Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

                    Dim BtrMod1 As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)

                    Dim SttTim As Date = Now()

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Collecting Points ... ", False)
                    DotNetSupp.GenSystem.DoEvents()

                    For Each ObjId1 As ObjectId In SelRes1.Value.GetObjectIds

                        Dim ObjEnt1 As Autodesk.AutoCAD.DatabaseServices.Entity = ObjId1.GetObject(OpenMode.ForRead)
                        ' Points from every selected entity are appended to one list. Duplicates
                        ' between entities stay in the list at this stage.
                        Dim ObjPnts As List(Of Point3d) = SupExtEntity.Points(ObjEnt1, 0.0)
                        SurPnts1.AddRange(ObjPnts.ToArray)

                    Next

                    ' Reports how long point collection took, formatted to four decimals.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Collecting Points ... " & Now.Subtract(SttTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                    DotNetSupp.GenSystem.DoEvents()

                    If PrtRes1.StringResult = "Density" Then

                        Dim PrtDbo1 As New PromptDistanceOptions(vbCrLf & "DS> Search Radius:")
                        ' The stored radius is offered as the default, with 10.0 used when nothing
                        ' is stored. Pressing Enter accepts it.
                        PrtDbo1.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools", CNS1, "DenRad", 10.0)
                        PrtDbo1.UseDefaultValue = True
                        PrtDbo1.AllowNone = True
                        Dim PrtDbr1 As PromptDoubleResult = SupExtEditor.ActEdt().GetDistance(PrtDbo1)

                        If PrtDbr1.Status = PromptStatus.OK Then

                            Dim PrtKey2 As New PromptKeywordOptions(vbLf & "DS> Elev Factor:")
                            PrtKey2.Keywords.Add("Add")
                            PrtKey2.Keywords.Add("Subtract")
                            PrtKey2.Keywords.Add("Multiply")
                            PrtKey2.Keywords.Add("Divide")
                            PrtKey2.Keywords.Add("None")
                            PrtKey2.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", CNS1, "DenOpt", "None")
                            PrtKey2.AllowNone = True
                            Dim PrtRes2 As PromptResult = SupExtEditor.ActEdt().GetKeywords(PrtKey2)

                            If PrtRes2.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then

                                Dim SttDen As Date = Now()
                                Dim DenPnts As New List(Of Point3d)

                                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Applying Density ... ", False)
                                DotNetSupp.GenSystem.DoEvents()

                                ' Each point is compared with every point in the list, so the work
                                ' grows with the square of the point count. Points equal to the
                                ' current one, itself included, are not counted.
                                For Each SurPnt As Point3d In SurPnts1

                                    Dim DenNum As Integer = 0

                                    For Each DenPnt As Point3d In SurPnts1
                                        If SurPnt.Equals(DenPnt) = False Then
                                            If SupExtPoint3d.DistanceTo(SurPnt, DenPnt, False) <= PrtDbr1.Value Then DenNum += 1
                                        End If
                                    Next

                                    ' Example with Z = 100 and 3 neighbours in range: Add gives
                                    ' 103, Subtract gives 97, Multiply gives 300, Divide gives
                                    ' about 33.33, and None gives 3.
                                    Dim ElvFtr As Double = SurPnt.Z

                                    Select Case PrtRes2.StringResult
                                        Case "Add"
                                            ElvFtr += DenNum
                                        Case "Subtract"
                                            ElvFtr -= DenNum
                                        Case "Multiply"
                                            ElvFtr *= DenNum
                                        Case "Divide"
                                            ' With no neighbours, Divide leaves Z unchanged
                                            ' instead of dividing by zero. By contrast, Multiply
                                            ' with no neighbours gives 0.
                                            If DenNum <> 0 Then ElvFtr /= DenNum
                                        Case "None"
                                            ElvFtr = DenNum
                                    End Select

                                    ' X and Y are kept, and only Z takes the derived value.
                                    DenPnts.Add(New Point3d(SurPnt.X, SurPnt.Y, ElvFtr))

                                Next

                                ' The derived points replace the collected ones for the rest of
                                ' the command.
                                SurPnts1 = New List(Of Point3d)(DenPnts.ToArray)

                                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Applying Density ... " & Now.Subtract(SttDen).TotalSeconds.ToString("0.0000 Seconds"), True)
                                DotNetSupp.GenSystem.DoEvents()

                                ' The radius and the factor are stored only after the density pass
                                ' has finished.
                                DotNetSupp.GenRegistry.RegPutValue("C3DTools", CNS1, "DenRad", PrtDbr1.Value)
                                DotNetSupp.GenRegistry.RegPutValue("C3DTools", CNS1, "DenOpt", PrtRes2.StringResult)

                                DenPnts.Clear()
                            End If
                        End If
                    End If

                    ' After the optional density pass, the list goes through PurgeDups before the
                    ' point count is checked.
                    SupExtPoint3d.PurgeDups(SurPnts1, False)

                    ' At least three points are required to build a surface. With fewer, no
                    ' surface is made, and the transaction simply commits.
                    If SurPnts1.Count > 2 Then

                        Dim SttSur As Date = Now()
                        ' The new surface's name comes from DotNetSupp.GenDateTime.DateTimeKey.
                        Dim NewSur As String = DotNetSupp.GenDateTime.DateTimeKey(Nothing)

                        ' Now Create Surface

                        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Creating TinSurface [" & NewSur & "] with (" & SurPnts1.Count & ") Points ... ", False)
                        DotNetSupp.GenSystem.DoEvents()

                        Dim CvlDoc As CivilDocument = CivilApplication.ActiveDocument

                        ' Creates the "Border Only" surface style when the document lacks it, so
                        ' the lookup on the next line can succeed.
                        If CivilApplication.ActiveDocument.Styles.SurfaceStyles.Contains("Border Only") = False Then CivilApplication.ActiveDocument.Styles.SurfaceStyles.Add("Border Only")

                        Dim SurSty As ObjectId = CivilApplication.ActiveDocument.Styles.SurfaceStyles("Border Only")
                        ' Creates the surface in the active drawing and returns its ObjectId. It
                        ' is then opened for write in the current transaction.
                        Dim TinSur1 As ObjectId = Autodesk.Civil.DatabaseServices.TinSurface.Create(NewSur, SurSty)
                        Dim TinSur2 As TinSurface = TinSur1.GetObject(OpenMode.ForWrite)
                        TinSur2.Description = "Created with AlreMex C3DTools"

                        ' All points are added as vertices in a single call. Rebuild then updates
                        ' the surface from them.
                        TinSur2.AddVertices(SupExtPntCollection.ToCollection(SurPnts1))

                        TinSur2.Rebuild()

                        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Creating TinSurface [" & NewSur & "] with (" & SurPnts1.Count & ") Points ... " & Now.Subtract(SttSur).TotalSeconds.ToString("0.000 Seconds"), True)
                        DotNetSupp.GenSystem.DoEvents()


                    End If


                    ' The new surface and any new style are kept only through this commit. Leaving
                    ' the Using block early without a commit discards them.
                    tr.Commit()

                End Using
            End If
        End If
    End Sub
#End Region

#End Region

End Module
