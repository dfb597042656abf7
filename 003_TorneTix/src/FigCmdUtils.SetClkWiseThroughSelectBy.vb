' Provides three editor commands for figures and similar linework picked in the drawing.
' SetClkWise reverses figures so that closed shapes run in the chosen rotation and zero-area ones
' run toward increasing X. Segment moves one end vertex of a picked segment to a new 3D length, a
' typed elevation or a surface hit. SelectBy filters a selection by 2D area, vertex elevations or
' 2D length and makes the figures that pass the current selection. Each command offers its last
' keyword choice from the registry as the default, saves the new choice back, and does its reads
' or edits inside one transaction that is committed at the end.
Option Explicit On
Option Strict On
Option Infer On

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports DotNetSupp
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Civ = Autodesk.Civil.DatabaseServices


Partial Module FigCmdUtils

    '    Set Figure Direction to ClockWise
    Public Sub SetClkWise()
        SetCommandHelp(ActEdt, "")
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim FilTyp As New List(Of TypedValue)
        ' ARC is removed from the DXF type list, so arcs cannot be picked here, though SelectBy
        ' still accepts them.
        FilTyp.Add(New TypedValue(CInt(DxfCode.Start), "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE".Replace("ARC,", "")))
        Dim FilIds As New SelectionFilter(FilTyp.ToArray)
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(FilIds)
        If SelRes.Status = PromptStatus.OK Then
            Dim KeyOpts As New PromptKeywordOptions(vbCrLf & "DS> Set Direction to:")
            KeyOpts.Keywords.Add("clockWise")
            KeyOpts.Keywords.Add("Counterclockwise")
            ' The default is the choice saved by the last run, falling back to clockWise when
            ' nothing is stored.
            KeyOpts.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", "FigSetClk", "PriOpt", "clockWise"))
            Dim KeyRes As PromptResult = ActEdt.GetKeywords(KeyOpts)
            ' Taking the default with Enter and typing a keyword give different statuses, so both
            ' count as a choice; the choice is then stored as the next default.
            If KeyRes.Status = PromptStatus.OK Or KeyRes.Status = PromptStatus.Keyword Then
                GenRegistry.RegPutValue("C3DTools", "FigSetClk", "PriOpt", KeyRes.StringResult)
                ' IsClk is True only for the exact keyword clockWise, so Counterclockwise gives
                ' False.
                Dim IsClk As Boolean = CBool(IIf(KeyRes.StringResult = "clockWise", True, False))
                ' The counters count only reversed figures: NmbEnd counts closed figures that had
                ' the wrong rotation, and NmbRev counts open ones plus zero-area ones. A figure
                ' already in the right direction adds to neither count.
                Dim NmbEnd As Integer = 0
                Dim NmbRev As Integer = 0
                Using AcTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                    For ObjItm As Integer = 0 To SelRes.Value.GetObjectIds.Length - 1
                        Dim FigIdt As ObjectId = SelRes.Value.GetObjectIds(ObjItm)
                        Dim FigEnt As Entity = DirectCast(AcTrn.GetObject(FigIdt, OpenMode.ForWrite), Entity)
                        ' The points are read before any reversal, so FigPnt(0) keeps the original
                        ' start point for the origin reset below.
                        Dim FigPnt As List(Of Point3d) = Vertex3dList.Points(GenFigures.GetData(FigEnt))
                        Dim FigArr As Double = SupExtPoint3d.Area(FigPnt)
                        ' An area that rounds to zero at five decimals, such as a straight run,
                        ' has no rotation. Such a figure is oriented to run from lower to higher X
                        ' instead, and it is counted as open even when it is closed.
                        If GenDouble.RoundTo(FigArr, 5).Equals(0.0#) Then
                            If SupExtPoint3d.First(FigPnt).X > SupExtPoint3d.Last(FigPnt).X Then
                                GenFigures.FigReverse(FigIdt)
                                NmbRev += 1
                            End If
                        Else
                            ' A figure is reversed only when its rotation differs from the one
                            ' asked for.
                            If SupExtPoint3d.Clockwise(FigPnt) <> IsClk Then
                                GenFigures.FigReverse(FigIdt)
                                If SupExtEntity.IsClosed(FigEnt) Then
                                    ' Reversing a closed figure can change which vertex comes
                                    ' first, so its origin is set back to the start point captured
                                    ' before the reversal. The shape keeps the same start point
                                    ' while its direction changes.
                                    GenFigures.FigOrigin(FigIdt, FigPnt(0))
                                    NmbEnd += 1
                                Else
                                    NmbRev += 1
                                End If
                            End If
                        End If
                    Next
                    AcTrn.Commit()
                End Using
                EchoString(ActEdt, "DS> Processed (" & CStr(NmbEnd) & ") Closed Figures, (" & CStr(NmbRev) & ") Open Figures.", True)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Lets the user pick one segment of an open figure and move the segment's end nearest the
    ''' pick, keeping the other end fixed and the segment's azimuth unchanged.
    ''' </summary>
    Public Sub Segment()
        SetCommandHelp(ActEdt, "")
        Dim EntOpts As New PromptEntityOptions(vbLf & "DS> Select Figure Segment:")
        EntOpts.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Passing True for each class allows that exact class only, so derived types are rejected.
        EntOpts.AddAllowedClass(GetType(Line), True)
        EntOpts.AddAllowedClass(GetType(Polyline3d), True)
        EntOpts.AddAllowedClass(GetType(Civ.FeatureLine), True)
        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(EntOpts)
        If EntRes.Status = PromptStatus.OK Then
            Dim SetDat As Boolean = True
            Dim FigIdt As ObjectId = EntRes.ObjectId
            Dim PckPnt As Point3d = EntRes.PickedPoint
            Using AcTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim FigEnt As Entity = DirectCast(AcTrn.GetObject(FigIdt, OpenMode.ForWrite), Entity)
                ' Only open figures are edited; a closed one gets a message and is left as it is.
                If Not SupExtEntity.IsClosed(FigEnt) Then
                    Dim FigVtx As List(Of Vertex3d) = GenFigures.GetData(FigEnt)
                    If Not Vertex3dList.ClosesBad(FigVtx) Then
                        ' SegPar is the curve parameter at the picked point. Its whole part is the
                        ' index of the vertex that starts the segment, and its fraction is the
                        ' position along that segment.
                        Dim SegPar As Double = SupExtCurve.Segment(DirectCast(FigEnt, Curve), PckPnt)
                        Dim SegFrc As Double = SegPar - Fix(SegPar)
                        Dim IdxEnd As Integer
                        Dim IdxBeg As Integer
                        ' The vertex nearer the pick becomes IdxEnd, the vertex that moves. For
                        ' SegPar 2.3, IdxEnd is 2 and IdxBeg is 3; for 2.7, IdxEnd is 3 and IdxBeg
                        ' is 2; for exactly 3.0, IdxEnd is 3 and IdxBeg is 2. A pick exactly at
                        ' 0.0 falls to the second branch and gives IdxEnd 0 and IdxBeg 1.
                        If SegFrc = 0.0# AndAlso SegPar > 0.0# Then
                            IdxEnd = CInt(Fix(SegPar) - 0.0#)
                            IdxBeg = CInt(Fix(SegPar) - 1.0#)
                        ElseIf SegFrc < 0.5 Then
                            IdxEnd = CInt(Fix(SegPar) + 0.0#)
                            IdxBeg = CInt(Fix(SegPar) + 1.0#)
                        Else
                            IdxEnd = CInt(Fix(SegPar) + 1.0#)
                            IdxBeg = CInt(Fix(SegPar) + 0.0#)
                        End If
                        ' IdxBeg is the fixed base. Every method writes only FigVtx(IdxEnd),
                        ' placing it along SegAzm from the base.
                        Dim EndPnt As Point3d = FigVtx(IdxEnd).Point
                        Dim BegPnt As Point3d = FigVtx(IdxBeg).Point
                        Dim SegAzm As Double = SupExtMath.Azimuth(BegPnt, EndPnt)
                        ' SegDis, taken with the flag False, is the run along the azimuth that
                        ' PntPolar uses. SegLen, taken with True, is the length echoed as 3D.
                        Dim SegDis As Double = SupExtMath.Distance(BegPnt, EndPnt, False)
                        Dim SegSlp As Double = SupExtPoint3d.SlopeTo(BegPnt, EndPnt)
                        ' When glyphs are on, a dot marks the fixed base, a plus marks the pick
                        ' and an arrow marks the end that will move, pointing along the segment.
                        If MapDefault.DisGlyTog Then
                            DrawDot(ActEdt, BegPnt, 10)
                            DrawPlus(ActEdt, PckPnt, 10)
                            DrawArrow(ActEdt, EndPnt, SegAzm, 10)
                        End If
                        Dim KeyOpts As New PromptKeywordOptions(vbCrLf & "DS> Method:")
                        KeyOpts.Keywords.Add("Distance")
                        KeyOpts.Keywords.Add("Elevation")
                        KeyOpts.Keywords.Add("Surface")
                        ' The default method is the last saved one, or Elevation when none is
                        ' stored.
                        KeyOpts.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", "FigExtEnd", "PrcMth", "Elevation"))
                        Dim KeyRes As PromptResult = ActEdt.GetKeywords(KeyOpts)
                        If KeyRes.Status = PromptStatus.OK Or KeyRes.Status = PromptStatus.Keyword Then
                            GenRegistry.RegPutValue("C3DTools", "FigExtEnd", "PrcMth", KeyRes.StringResult)
                            Select Case KeyRes.StringResult.ToUpper
                                Case "DISTANCE"
                                    Dim SegLen As Double = SupExtMath.Distance(BegPnt, EndPnt, True)
                                    EchoString(ActEdt, "DS> Current Segment (3D): " & SegLen.ToString("0.000"), True)
                                    Dim DisOpt As New PromptDoubleOptions(vbCrLf & "DS> Distance (3D):")
                                    Dim DisRes As PromptDoubleResult = ActEdt.GetDouble(DisOpt)
                                    If DisRes.Status = PromptStatus.OK Then
                                        ' The new 3D length is turned into a run with the same
                                        ' grade. For a base at Z 0 and an end 3 away in plan at Z
                                        ' 4: SegLen is 5 and SegRat is 5/3. An entry of 10 gives
                                        ' NewDis 6 and NewEle 0 + 4 × (6/3) = 8, so the new 3D
                                        ' length is 10.
                                        Dim SegRat As Double = SegLen / SegDis
                                        Dim EleDif As Double = EndPnt.Z - BegPnt.Z
                                        Dim NewDis As Double = DisRes.Value / SegRat
                                        Dim NewEle As Double = BegPnt.Z + EleDif * (NewDis / SegDis)
                                        FigVtx(IdxEnd).Point = SupExtMath.PntPolar(BegPnt, SegAzm, NewDis, NewEle)
                                    End If
                                Case "ELEVATION"
                                    ' A zero slope cannot give a distance from an elevation
                                    ' change, because the division below needs a grade.
                                    If SegSlp <> 0.0# Then
                                        Dim EleOpt As New PromptDoubleOptions(vbCrLf & "DS> Elevation:") With {.DefaultValue = EndPnt.Z}
                                        Dim EleRes As PromptDoubleResult = ActEdt.GetDouble(EleOpt)
                                        If EleRes.Status = PromptStatus.OK Then
                                            Dim EleDif As Double = EleRes.Value - EndPnt.Z
                                            ' SegSlp is treated as rise per unit of run. With
                                            ' SegDis 100 and slope 0.02, asking for an end
                                            ' elevation 3 higher gives DisDif 150 and NewDis 250,
                                            ' so the end slides out along the same grade.
                                            Dim DisDif As Double = EleDif / SegSlp
                                            Dim NewDis As Double = SegDis + DisDif
                                            Dim NewPnt As Point3d = SupExtMath.PntPolar(BegPnt, SegAzm, NewDis, EleRes.Value)
                                            FigVtx(IdxEnd).Point = NewPnt
                                        End If
                                    Else
                                        EchoString(ActEdt, "DS> Flat Segment, Elevation Option Not Applicable !!!", True)
                                        ' This is the only place SetDat is cleared, so a flat
                                        ' segment is not written back.
                                        SetDat = False
                                    End If
                                Case "SURFACE"
                                    Dim SurInf As Surfaces.SurfaceInfo = Surfaces.EditorSelect()
                                    If SurInf.ValRes Then
                                        ' Intersection uses the line through the base and the
                                        ' current end. If the result is not a valid point, the end
                                        ' vertex keeps its position.
                                        Dim IntPnt As Point3d = Surfaces.Intersection(SurInf.SurNam, BegPnt, EndPnt)
                                        If SupExtPoint3d.IsValid(IntPnt) Then
                                            FigVtx(IdxEnd).Point = IntPnt
                                            EchoString(ActEdt, "DS> Insersect: " & SupExtPoint3d.ToStringXYZ(IntPnt, "0.00"), True)
                                        End If
                                    End If
                            End Select
                            ' Because SetDat is cleared only in the flat case, a cancelled
                            ' distance, elevation or surface prompt still writes back the
                            ' unchanged vertex list.
                            If SetDat Then GenFigures.SetData(FigEnt, FigVtx)
                        End If
                    Else
                        EchoString(ActEdt, "DS> Selected Figure Is Improperly Closed !!!", True)
                    End If
                    ' Glyphs are cleared for every open figure, including the improperly closed
                    ' case where none were drawn.
                    If MapDefault.DisGlyTog Then DrawClear(ActEdt)
                Else
                    EchoString(ActEdt, "DS> Selected Figure Is Closed !!!", True)
                End If
                ' The transaction is committed on every path, including the closed and improperly
                ' closed cases where nothing changed.
                AcTrn.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Filters a picked set of figures by one chosen measure and hands the ids that pass to
    ''' SetSelection. Any cancelled prompt leaves the list empty and ends with the no-match message.
    ''' </summary>
    Public Sub SelectBy()
        ' The bounds are assigned only after both the minimum and maximum prompts return OK.
        Dim MinAre As Double
        Dim MaxAre As Double
        Dim MinEle As Double
        Dim MaxEle As Double
        Dim MinLen As Double
        Dim MaxLen As Double
        SetCommandHelp(ActEdt, "")
        Dim SelIds As New List(Of ObjectId)
        ActEdt.WriteMessage(vbLf & "DS> Select Figures To Evaluate ...")
        Dim FilTyp As New List(Of TypedValue)
        ' Unlike SetClkWise, this filter keeps ARC in the list.
        FilTyp.Add(New TypedValue(CInt(DxfCode.Start), "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim FilIds As New SelectionFilter(FilTyp.ToArray)
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(FilIds)
        If SelRes.Status = PromptStatus.OK Then
            Dim MthOpts As New PromptKeywordOptions(vbCrLf & "DS> Method:")
            MthOpts.Keywords.Add("Area")
            MthOpts.Keywords.Add("Elevation")
            MthOpts.Keywords.Add("Length")
            MthOpts.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", "FigSelCmd", "PriOpt", "Area"))
            Dim MthRes As PromptResult = ActEdt.GetKeywords(MthOpts)
            If MthRes.Status = PromptStatus.OK Or MthRes.Status = PromptStatus.Keyword Then
                GenRegistry.RegPutValue("C3DTools", "FigSelCmd", "PriOpt", MthRes.StringResult)
                Select Case MthRes.StringResult.ToUpper
                    Case "AREA"
                        Dim SetQlf As Boolean = False
                        Dim AreOpt1 As New PromptDoubleOptions(vbCrLf & "DS> Minimum Area:") With {.DefaultValue = 0.0#}
                        Dim AreRes1 As PromptDoubleResult = ActEdt.GetDouble(AreOpt1)
                        If AreRes1.Status = PromptStatus.OK Then
                            ' The default maximum is the Int32 maximum, used as a large upper
                            ' bound so that accepting both defaults lets any non-negative area
                            ' pass.
                            Dim AreOpt2 As New PromptDoubleOptions(vbCrLf & "DS> Maximum Area:") With {.DefaultValue = 2147483647.0#}
                            Dim AreRes2 As PromptDoubleResult = ActEdt.GetDouble(AreOpt2)
                            If AreRes2.Status = PromptStatus.OK Then
                                MinAre = AreRes1.Value
                                MaxAre = AreRes2.Value
                                SetQlf = True
                            End If
                        End If
                        If SetQlf Then
                            Using AcTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                                For ObjItm As Integer = 0 To SelRes.Value.GetObjectIds.Length - 1
                                    Dim FigIdt As ObjectId = SelRes.Value.GetObjectIds(ObjItm)
                                    ' Objects are opened through ObjectId.GetObject, which uses
                                    ' the transaction started above. Entities that are not curves
                                    ' are skipped, not failed.
                                    Dim FigCrv As Curve = TryCast(FigIdt.GetObject(OpenMode.ForRead), Curve)
                                    If FigCrv Is Nothing Then Continue For
                                    Dim FigAre As Double = SupExtCurve.Area2D(FigCrv)
                                    ' Both bounds are inclusive, so a figure whose area equals the
                                    ' minimum or maximum qualifies.
                                    If FigAre >= MinAre AndAlso FigAre <= MaxAre Then
                                        SelIds.Add(FigIdt)
                                    End If
                                Next
                                AcTrn.Commit()
                            End Using
                        End If
                    Case "ELEVATION"
                        Dim KeyOpts As New PromptKeywordOptions(vbCrLf & "DS> Option:")
                        KeyOpts.Keywords.Add("Flat")
                        KeyOpts.Keywords.Add("Range")
                        ' This prompt has no stored default, and the choice is not saved. Flat
                        ' needs no bounds, so SetQlf starts True and only Range clears it until
                        ' both bounds are given.
                        Dim KeyRes As PromptResult = ActEdt.GetKeywords(KeyOpts)
                        If KeyRes.Status = PromptStatus.OK Or KeyRes.Status = PromptStatus.Keyword Then
                            Dim SetQlf As Boolean = True
                            If KeyRes.StringResult.ToUpper = "RANGE" Then
                                SetQlf = False
                                Dim EleOpt1 As New PromptDoubleOptions(vbCrLf & "DS> Minimum Elevation:") With {.DefaultValue = -2147483648.0#}
                                Dim EleRes1 As PromptDoubleResult = ActEdt.GetDouble(EleOpt1)
                                If EleRes1.Status = PromptStatus.OK Then
                                    Dim EleOpt2 As New PromptDoubleOptions(vbCrLf & "DS> Maximum Elevation:") With {.DefaultValue = 2147483647.0#}
                                    Dim EleRes2 As PromptDoubleResult = ActEdt.GetDouble(EleOpt2)
                                    If EleRes2.Status = PromptStatus.OK Then
                                        MinEle = EleRes1.Value
                                        MaxEle = EleRes2.Value
                                        SetQlf = True
                                    End If
                                End If

                            End If
                            If SetQlf Then
                                Using AcTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                                    For ObjItm As Integer = 0 To SelRes.Value.GetObjectIds.Length - 1
                                        Dim FigIdt As ObjectId = SelRes.Value.GetObjectIds(ObjItm)
                                        ' Unlike the area and length loops, this one casts to
                                        ' Entity and does not skip anything.
                                        Dim FigEnt As Entity = DirectCast(FigIdt.GetObject(OpenMode.ForRead), Entity)
                                        Dim FigVtx As List(Of Vertex3d) = GenFigures.GetData(FigEnt)
                                        Dim FigEle As List(Of Double) = Vertex3dList.Elevations(FigVtx)
                                        Dim PntMin As Double = DotNetSupp.GenDouble.Minimum(FigEle)
                                        Dim PntMax As Double = DotNetSupp.GenDouble.Maximum(FigEle)
                                        If KeyRes.StringResult.ToUpper = "FLAT" Then
                                            ' Flat means the lowest and highest vertex elevations
                                            ' are exactly equal, so every vertex has the same Z,
                                            ' with no tolerance.
                                            If PntMin.Equals(PntMax) Then
                                                SelIds.Add(FigIdt)
                                            End If
                                        ElseIf KeyRes.StringResult.ToUpper = "RANGE" Then
                                            ' A figure qualifies only when all its vertex
                                            ' elevations lie within the inclusive range.
                                            If PntMin >= MinEle AndAlso PntMax <= MaxEle Then
                                                SelIds.Add(FigIdt)
                                            End If
                                        End If
                                    Next
                                    AcTrn.Commit()
                                End Using
                            End If
                        End If
                    Case "LENGTH"
                        Dim SetQlf As Boolean = False
                        Dim LenOpt1 As New PromptDoubleOptions(vbCrLf & "DS> Minimum Length:") With {.DefaultValue = 0.0#}
                        Dim LenRes1 As PromptDoubleResult = ActEdt.GetDouble(LenOpt1)
                        If LenRes1.Status = PromptStatus.OK Then
                            Dim LenOpt2 As New PromptDoubleOptions(vbCrLf & "DS> Maximum Length:") With {.DefaultValue = 2147483647.0#}
                            Dim LenRes2 As PromptDoubleResult = ActEdt.GetDouble(LenOpt2)
                            If LenRes2.Status = PromptStatus.OK Then
                                MinLen = LenRes1.Value
                                MaxLen = LenRes2.Value
                                SetQlf = True
                            End If
                        End If
                        If SetQlf Then
                            Using AcTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                                For ObjItm As Integer = 0 To SelRes.Value.GetObjectIds.Length - 1
                                    Dim FigIdt As ObjectId = SelRes.Value.GetObjectIds(ObjItm)
                                    Dim FigCrv As Curve = TryCast(FigIdt.GetObject(OpenMode.ForRead), Curve)
                                    If FigCrv Is Nothing Then Continue For
                                    ' The same inclusive test as the area case, applied to the 2D
                                    ' length.
                                    Dim FigLen As Double = SupExtCurve.Length2D(FigCrv)
                                    If FigLen >= MinLen AndAlso FigLen <= MaxLen Then
                                        SelIds.Add(FigIdt)
                                    End If
                                Next
                                AcTrn.Commit()
                            End Using
                        End If
                End Select
            End If
        End If
        ' The list is empty after a cancel at any prompt, as well as when no figure met the test.
        If SelIds.Count > 0 Then
            SetSelection(ActEdt, SelIds)
            EchoString(ActEdt, "DS> Total of (" & CStr(SelIds.Count) & ") Figures Selected", True)
        Else
            EchoString(ActEdt, "DS> No Qualifying Figures Found !!!", True)
        End If
    End Sub
End Module
