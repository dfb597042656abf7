' Sizes a pond inside a closed Civil 3D FeatureLine by searching for the water-level elevation
' whose volume matches a target. The pick handler checks the line, stores its id in FeaOid and
' enables Accept. The load handler fills the style dictionary and settings that Accept_Click
' reads, and the closing handler writes some of them back to the registry. Accept_Click builds a
' sloped temporary surface from the line and a 3D offset. It then repeatedly extracts one contour,
' measures the volume between a flat level and the pond floor, and moves the elevation until the
' volume is within tolerance or a limit stops it.
Imports DotNetSupp
Imports AppSupport
Imports FormSupport
Imports ObjectSupport
#If C3D2022 Then
Imports SupC3D2022
#ElseIf C3D2021 Then
Imports SupC3D2021
#ElseIf C3D2019 Then
Imports SupC3D2019
#ElseIf C3D2018 Then
Imports SupC3D2018
#ElseIf C3D2016 Then
Imports SupC3D2016
Imports Autodesk.AutoCAD.ApplicationServices.Core
#ElseIf C3D2015 Then
Imports SupC3D2015
#ElseIf C3D2014 Then
Imports SupC3D2014
#ElseIf C3D2013 Then
Imports SupC3D2013
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
#ElseIf C3D2012 Then
Imports SupC3D2012
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
#End If

Imports Autodesk.Civil
Imports Autodesk.Civil.DataShortcuts
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class SurPondDesign

#Region " Class Data"

    ''' <summary>
    ''' Id of the picked FeatureLine, Null until FeaPik_Click accepts a closed line with area; the
    ''' same step enables Accept, and Accept_Click opens this id directly.
    ''' </summary>
    Private FeaOid As ObjectId = ObjectId.Null
    ''' <summary>
    ''' Surface style ids keyed by name, filled at load; Accept_Click looks up the PRI, SEC and VOL
    ''' styles by the combo box texts, and the temporary surface by the basic style name.
    ''' </summary>
    Private StyDic As Dictionary(Of String, ObjectId)

    ''' <summary>
    ''' Registry subkey under MelnoRex for this form's saved settings, and also the topic key passed
    ''' to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "SurPndDes"

#End Region

#Region " Form Events"

    'Performs the pond design command

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' The target volume must exceed the picked line's area as shown in FeaAre, meaning an
        ' average depth above 1 over that area; for example, area 500.00 needs a target over 500.
        ' Otherwise the form stays open with a message.
        If CDbl(TarVol.Value) > GenStrings.ToDouble(FeaAre.Text) Then

            'Get Objects

            Dim SttPnt As New Point3d  'Typically only used for FeatureLine offset
            Dim AddFea As Boolean = False
            Dim FeaSty As String = "Standard"

            'Get the selected FeatureLine

            Dim OldOid As New List(Of ObjectId)
            ' PriOid first holds the offset line and then each pass's contour; SecOid stays the
            ' picked line, which forms the inner edge of every sloped surface.
            Dim PriOid As ObjectId = ObjectId.Null
            Dim SecOid As ObjectId = ObjectId.Null

            Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
            Dim ActDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

            ' Everything below runs in one transaction, which is committed on success and on each
            ' error path alike.
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction

                Dim CurFea As FeatureLine = ActTrn.GetObject(FeaOid, OpenMode.ForRead)
                FeaSty = CurFea.StyleName

                Dim CurSpc As BlockTableRecord = ActTrn.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)

                'Create 3D Offsets

                Dim FeaOff As List(Of ObjectId) = Get3dOffsets(CurFea.ObjectId, SttPnt, CDbl(BegOfs.Value), CDbl(BegOfs.Value / SidSlp.Value))

                ' Get3dOffsets is given a horizontal distance of BegOfs and a vertical one of
                ' BegOfs / SidSlp, which is 120 / 6 = 20 with the defaults. Exactly one resulting
                ' line is required; anything else is queued for erasure.
                If FeaOff.Count = 1 Then

                    SecOid = FeaOid
                    PriOid = FeaOff(0)

                    Dim NewNam As String = PndNam.Text & "-TMP"
                    Dim BreColl As New ObjectIdCollection({PriOid, SecOid})
                    ' The temporary surface spans the picked line and the offset as standard
                    ' breaklines, so each contour taken from it is a ring between the two.
                    Dim NewSur As ObjectId = TinSurface.Create(NewNam, StyDic(SurfaceStyleBasic(CivDoc)))
                    Dim NewTin As TinSurface = NewSur.GetObject(OpenMode.ForWrite)

                    NewTin.BreaklinesDefinition.AddStandardBreaklines(BreColl, CDbl(MidOrd.Value), CDbl(MaxDis.Value), CDbl(WedDis.Value), Deg2Rad(CDbl(WedAng.Value)))

                    'Proximity Edits

                    If PrxBrk.Checked Then

                        ' Connectors join matching vertices only when both lines have the same end
                        ' parameter, so vertex hdx on one line pairs with vertex hdx on the other.
                        Dim FeaCur As FeatureLine = ActTrn.GetObject(PriOid, OpenMode.ForRead)

                        If FeaCur.EndParam = CurFea.EndParam Then

                            Dim BrkLst As New List(Of ObjectId)
                            For hdx As Double = 0 To CurFea.EndParam Step 1
                                Dim StaVtxPnt As Point3d = CurFea.GetPointAtParameter(hdx)
                                Dim EndVtxPnt As Point3d = FeaCur.GetPointAtParameter(hdx)
                                ' Each connector is a flat two-vertex polyline. It is appended to
                                ' the current space so it has an id for the breakline call, then
                                ' it is queued for erasure.
                                Dim BrkCur As New Polyline(2)
                                BrkCur.AddVertexAt(0, StaVtxPnt.To2D, 0, 0, 0)
                                BrkCur.AddVertexAt(1, EndVtxPnt.To2D, 0, 0, 0)
                                CurSpc.AppendEntity(BrkCur)
                                ActTrn.AddNewlyCreatedDBObject(BrkCur, True)
                                BrkLst.Add(BrkCur.ObjectId)
                            Next

                            NewTin.BreaklinesDefinition.AddProximityBreaklines(New ObjectIdCollection(BrkLst.ToArray), CDbl(MidOrd.Value))
                            OldOid.AddRange(BrkLst.ToArray)

                        End If

                    End If

                    ' The offset line and the temporary surface are erased at the end, while the
                    ' contour kept from an accepted pass is never put in this list.
                    OldOid.Add(PriOid)
                    OldOid.Add(NewSur)

                    NewTin.Rebuild()

                    Dim ItrIdx As Integer = 0
                    Dim PrvVol As Double = 0.0
                    ' Both elevations start at the line's highest Z. NewEle moves each pass, while
                    ' TarEle keeps the elevation where PrvVol was measured, the base for interpolation.
                    Dim NewEle As Double = CurFea.GeometricExtents.MaxPoint.Z

                    Dim TarEle As Double = CurFea.GeometricExtents.MaxPoint.Z
                    ' The ring's top is the offset's highest Z; no contour is taken at or above it.
                    Dim TopFea As FeatureLine = ActTrn.GetObject(PriOid, OpenMode.ForRead)
                    Dim TopEle As Double = TopFea.GeometricExtents.MaxPoint.Z

                    Dim NewLop As Boolean = False
                    ' The loop ends only when NewLop is set, which happens on acceptance, on a
                    ' contour count error or at the iteration limit.
                    Do While Not NewLop
                        If ItrIdx < MaxItr.Value Then

                            ' A single contour is required, because it becomes the pond's outer
                            ' edge at NewEle.
                            Dim SurCol As ObjectIdCollection = NewTin.ExtractContoursAt(NewEle)

                            If SurCol.Count = 1 Then

                                PriOid = SurCol(0)

                                'Determine the first tin volume

                                Dim PriNam As String = PndNam.Text & "-PRI"
                                ' PRI spans the contour and the picked line, giving the sloped
                                ' sides and the floor; SEC below holds the contour alone, so it is
                                ' flat at NewEle.
                                Dim PriBrk As New ObjectIdCollection({PriOid, SecOid})
                                Dim PriSur As ObjectId = TinSurface.Create(PriNam, StyDic(PriSty.Text))
                                Dim PriTin As TinSurface = PriSur.GetObject(OpenMode.ForWrite)
                                PriTin.BreaklinesDefinition.AddStandardBreaklines(PriBrk, CDbl(MidOrd.Value), CDbl(MaxDis.Value), CDbl(WedDis.Value), Deg2Rad(CDbl(WedAng.Value)))

                                PriTin.Rebuild()
                                PriTin.CreateSnapshot()
                                PriTin.RebuildSnapshot()

                                'Determine the secondary tin volume

                                Dim SecNam As String = PndNam.Text & "-SEC"
                                Dim SecSur As ObjectId = TinSurface.Create(SecNam, StyDic(SecSty.Text))
                                Dim SecTin As TinSurface = SecSur.GetObject(OpenMode.ForWrite)
                                Dim SecBrk As New ObjectIdCollection({PriOid})
                                SecTin.BreaklinesDefinition.AddStandardBreaklines(SecBrk, CDbl(MidOrd.Value), CDbl(MaxDis.Value), CDbl(WedDis.Value), Deg2Rad(CDbl(WedAng.Value)))

                                SecTin.Rebuild()
                                SecTin.CreateSnapshot()
                                SecTin.RebuildSnapshot()

                                'Determine the TinVolume between primary-secondary surfaces

                                Dim NewVol As String = PndNam.Text & "-VOL"
                                ' The volume surface uses SEC as base and PRI as comparison, so
                                ' its net volume is the space between the flat level and the pond
                                ' floor; its sign is dropped when it is read.
                                Dim VolSur As ObjectId = TinVolumeSurface.Create(NewVol, SecSur, PriSur, StyDic(VolSty.Text))
                                Dim VolTin As TinVolumeSurface = VolSur.GetObject(OpenMode.ForWrite)

                                VolTin.Rebuild()
                                VolTin.CreateSnapshot()
                                VolTin.RebuildSnapshot()

                                ' ItrIdx counts completed volume passes and is compared with
                                ' MaxItr at the top of each loop.
                                ItrIdx += 1
                                Dim NewNxt As Boolean = False
                                Dim VolCur As Double = Math.Abs(VolTin.GetVolumeProperties.UnadjustedNetVolume)
                                ' The first pass only records a volume and raises the elevation by
                                ' 1, no higher than 0.001 below the ring's top. While the measured
                                ' volume is still 0, this repeats, one unit higher each time; once a
                                ' pass held below the top finds volume, sizing goes on from TarEle.
                                If PrvVol > 0.0 OrElse (VolCur > 0.0 AndAlso NewEle > TarEle AndAlso TarEle + 1.0 >= TopEle - 0.001) Then
                                    ' VolPct is the relative miss as a percent. A target of 1000
                                    ' with 995 gives about 0.503, above the default 0.5, so
                                    ' another pass runs; 998 gives about 0.200 and is accepted.
                                    Dim VolDif As Double = (CDbl(TarVol.Value) / VolCur)
                                    Dim VolPct As Double = Math.Abs((1 - Math.Abs(VolDif)) * 100.0)
                                    If VolPct <= CDbl(TolVal.Value) Then
                                        EchoString(ActEdt(), "DS> Final Volume " & VolCur.ToString("0.0") &
                                                    " (" & GenDouble.Variance(VolCur, CDbl(TarVol.Value)).ToString("0.0000") & "% Variance), Elevation " &
                                                    NewEle.ToString("0.00") & ", in " & CStr(ItrIdx) & " Iterations", True)
                                        ' With PlnWed set, the accepted contour is weeded using
                                        ' the weeding angle, one fifth of that angle (4 gives 0.8)
                                        ' and the supplementing distance from MaxDis, and then
                                        ' closed.
                                        If PlnWed.Checked Then
                                            Dim NewPly As Polyline = ActTrn.GetObject(PriOid, OpenMode.ForWrite)
                                            SupExtPolyline.Weed(NewPly, CDbl(WedAng.Value), CDbl(WedAng.Value) / 5.0, CDbl(MaxDis.Value))
                                            NewPly.Closed = True
                                        End If
                                        If Not RetSur.Checked Then NewNxt = True
                                        NewLop = True
                                    Else
                                        OldOid.Add(PriOid)
                                        ' Linear interpolation runs from the first sample with volume,
                                        ' as PrvVol is never updated after it. Example: base 100 with
                                        ' 400, then 101 with 1600, for a target of 1000 gives 600
                                        ' / 1200 = 0.5, so the next elevation is 100.5.
                                        Dim VolNew As Double = CDbl(TarVol.Value) - PrvVol
                                        Dim VolRng As Double = (VolCur - PrvVol)
                                        Dim VolRat As Double = (VolNew / VolRng)
                                        Dim EleDif As Double = (NewEle - TarEle)
                                        Dim EleNew As Double = (EleDif * VolRat)
                                        ' In a ring under 1 deep the first pass interpolates from the
                                        ' last 0; the pass held below the top then becomes that sample.
                                        If PrvVol = 0.0 Then
                                            PrvVol = VolCur
                                            TarEle = NewEle
                                            EleNew -= EleDif
                                        End If
                                        ' A next elevation at or above the ring's top is taken 0.001
                                        ' below it; only when that still holds too little does the
                                        ' search go above the top and stop.
                                        NewEle = If(NewEle < TopEle - 0.001, Math.Min(TarEle + EleNew, TopEle - 0.001), TarEle + EleNew)
                                        NewNxt = True
                                    End If
                                Else
                                    PrvVol = VolCur
                                    TarEle = NewEle
                                    NewEle = If(NewEle < TopEle - 0.001, Math.Min(NewEle + 1.0, TopEle - 0.001), NewEle + 1.0)
                                    OldOid.Add(PriOid)
                                    NewNxt = True
                                End If

                                ' Each rejected pass erases its three surfaces so the next pass
                                ' creates fresh ones. An accepted pass keeps them, under the -PRI,
                                ' -SEC and -VOL names, only when RetSur is checked.
                                If NewNxt Then
                                    PriTin.Erase()
                                    SecTin.Erase()
                                    VolTin.Erase()
                                End If

                            Else

                                ' Zero contours or several at NewEle end the search, and whatever
                                ' was extracted is queued for erasure.
                                MsgBox("Contour Extraction Count Error", vbExclamation, "MelnoRex")
                                OldOid.AddRange(SurCol.ToArray)
                                NewLop = True

                            End If

                        Else

                            ' Reaching MaxItr ends the search. Every earlier contour is already
                            ' queued for erasure and its surfaces erased, so no sized result is
                            ' left.
                            MsgBox("Exceeded " & CStr(MaxItr.Value) & " Iterations", vbExclamation, "MelnoRex")
                            NewLop = True

                        End If
                    Loop

                Else

                    MsgBox("FeatureLine Offset Count Error", vbExclamation, "MelnoRex")
                    OldOid.AddRange(FeaOff.ToArray)

                End If

                ' All collected temporary ids are erased inside the transaction, just before it
                ' commits.
                ObjectErase(ActDbs, OldOid)

                ActTrn.Commit()

                If AddFea Then
                    FeatureAdd(PriOid, FeaSit.Text, FeaSty, Nothing)
                End If

            End Using

            ' The form closes after any run that got past the volume guard, including the error
            ' paths.
            Me.Close()

        Else

            MsgBox("Target Volume Appears Too Small", vbExclamation, Me.Text)

        End If

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    'Checks the selection to insure a single closed FeatureLine.

    Private Sub FeaPik_Click(sender As Object, e As EventArgs) Handles FeaPik.Click

        Dim ActEdt As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' The prompt accepts only FeatureLine objects, matched exactly; any other pick shows the
        ' reject message.
        Dim PtrOpt As New PromptEntityOptions(vbLf & "DS> Primary FeatureLine: ")
        PtrOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        PtrOpt.AddAllowedClass(GetType(FeatureLine), True)
        Dim PtrSel As PromptEntityResult = ActEdt.GetEntity(PtrOpt)

        If PtrSel.Status = PromptStatus.OK Then

            Dim ActDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction

                Dim CurBnd As FeatureLine = ActTrn.GetObject(PtrSel.ObjectId, OpenMode.ForRead)

                ' A line must be closed and enclose positive area. If either check fails, a
                ' message is echoed and FeaOid and Accept keep their previous state.
                If CurBnd.Closed Then

                    If CurBnd.Area > 0.0 Then

                        FeaNam.Text = CurBnd.Name
                        FeaSit.Text = CivFeature.SiteName(CurBnd)
                        FeaAre.Text = CurBnd.Area.ToString("0.00")
                        FeaMin.Text = CurBnd.GeometricExtents.MinPoint.Z.ToString("0.00")
                        FeaMax.Text = CurBnd.GeometricExtents.MaxPoint.Z.ToString("0.00")

                        ' The pond name defaults to the line's name, or to a DateTimeKey value
                        ' when the line is unnamed.
                        PndNam.Text = IIf(CurBnd.Name.Length > 0, CurBnd.Name, DateTimeKey(Nothing))
                        ' The default target is ten times the area, rounded to a whole number,
                        ' which always passes the Accept guard for positive areas; area 1234.56
                        ' gives 12346.
                        TarVol.Value = Math.Round((CurBnd.Area * 10.0), 0)

                        FeaOid = PtrSel.ObjectId
                        Accept.Enabled = True

                        PndNam.SelectAll()
                        PndNam.Focus()

                    Else

                        EchoString(ActEdt, "DS> FeatureLine contains no area!", True)

                    End If

                Else

                    EchoString(ActEdt, "DS> FeatureLine must be closed!", True)

                End If

                ActTrn.Commit()

            End Using

        End If

    End Sub

    'Saves registry selection settings on closing

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Only the values the user enters and the check boxes are saved. The breakline distances
        ' and the weeding angle are reloaded from the drawing's settings each time.
        RegPutValue("MelnoRex", ObjKey, "SidSlp", SidSlp.Value)
        RegPutValue("MelnoRex", ObjKey, "TolVal", TolVal.Value)
        RegPutValue("MelnoRex", ObjKey, "BegOfs", BegOfs.Value)
        RegPutValue("MelnoRex", ObjKey, "MaxItr", MaxItr.Value)
        RegPutValue("MelnoRex", ObjKey, "PrxBrk", PrxBrk.Checked)
        RegPutValue("MelnoRex", ObjKey, "PlnWed", PlnWed.Checked)
        RegPutValue("MelnoRex", ObjKey, "RetSur", RetSur.Checked)

    End Sub

    'Handles form initialization

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        If DarkTheme(ActEdt()) Then SetDark(Me, AppUseBlu)

        ' Breakline distances and the weeding angle start from the document's Add Surface
        ' Breaklines settings. The angle is read in radians, shown in degrees, and converted back
        ' with Deg2Rad when breaklines are added.
        Dim BreOpt As Settings.SettingsCmdAddSurfaceBreaklines = CivilApplication.ActiveDocument.Settings.GetSettings(Of Settings.SettingsCmdAddSurfaceBreaklines)()
        ' Missing registry values fall back to the defaults given here: side slope 6, start offset
        ' 120, tolerance 0.5 percent, 15 iterations and all three options on.
        SidSlp.Value = RegGetValue("MelnoRex", ObjKey, "SidSlp", 6.0#)
        MaxDis.Value = BreOpt.DataOptions.SupplementingDistance.Value
        MidOrd.Value = BreOpt.DataOptions.MidOrdinateDistance.Value
        WedAng.Value = Rad2Deg(BreOpt.DataOptions.WeedingAngle.Value)
        WedDis.Value = BreOpt.DataOptions.WeedingDistance.Value
        BegOfs.Value = RegGetValue("MelnoRex", ObjKey, "BegOfs", 120.0#)
        TolVal.Value = RegGetValue("MelnoRex", ObjKey, "TolVal", 0.5)
        MaxItr.Value = RegGetValue("MelnoRex", ObjKey, "MaxItr", 15)
        PrxBrk.Checked = RegGetValue("MelnoRex", ObjKey, "PrxBrk", True)
        PlnWed.Checked = RegGetValue("MelnoRex", ObjKey, "PlnWed", True)
        RetSur.Checked = RegGetValue("MelnoRex", ObjKey, "RetSur", True)

        ' Called directly so the style controls match RetSur even when loading left its value
        ' unchanged and no event was raised.
        RetSur_CheckedChanged(Nothing, Nothing)

        Dim ActDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction

            Dim CurDoc As CivilDocument = CivilApplication.ActiveDocument

            'Add the internal border only style if it does not exist

            If Not CurDoc.Styles.SurfaceStyles.Contains("Border Only") Then
                CurDoc.Styles.SurfaceStyles.Add("Border Only")
            End If

            'Populate the surface style dropdowns

            StyDic = SurfaceStyleDictionary(CurDoc)

            ' Each style name goes into all three combo boxes, and the same names are the keys
            ' Accept_Click uses to find the style ids.
            For Each kvp As KeyValuePair(Of String, ObjectId) In StyDic
                PriSty.Items.Add(kvp.Key)
                SecSty.Items.Add(kvp.Key)
                VolSty.Items.Add(kvp.Key)
            Next

            ' All three default to the name returned by SurfaceStyleBasic, which is also the style
            ' given to the temporary surface.
            PriSty.Text = SurfaceStyleBasic(CurDoc)
            SecSty.Text = SurfaceStyleBasic(CurDoc)
            VolSty.Text = SurfaceStyleBasic(CurDoc)

            ActTrn.Commit()

        End Using

        FeaPik.Focus()

    End Sub

    'Set the sizable feature after initial form load - Change is required to avoid forms preference issues !

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Me.FormBorderStyle = FormBorderStyle.Sizable

    End Sub

    'Enable the retain surface group

    Private Sub RetSur_CheckedChanged(sender As Object, e As EventArgs) Handles RetSur.CheckedChanged

        ' The style pickers only affect surfaces that are kept, so they are disabled while RetSur
        ' is cleared.
        PriLbl.Enabled = RetSur.Checked
        PriSty.Enabled = RetSur.Checked
        SecLbl.Enabled = RetSur.Checked
        SecSty.Enabled = RetSur.Checked
        VolLbl.Enabled = RetSur.Checked
        VolSty.Enabled = RetSur.Checked

    End Sub

    'Displays the help topic

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt(), ObjKey)

    End Sub

#End Region

End Class
