' Finds the elevation at which a volume surface, bounded by a contour inside a closed feature
' line, matches a target volume, and leaves that contour in the drawing. FeaPik_Click stores the
' chosen feature line and enables Accept. MainForm_Load fills the style lists, loads registry
' values and reads the drawing's breakline settings, and MainForm_FormClosing writes the registry
' values back. Accept_Click builds a temporary TIN from the feature line and an offset of it. It
' then repeatedly extracts a contour at a trial elevation, builds primary, secondary and volume
' surfaces from that contour, and interpolates a new elevation until the volume is within
' tolerance or a limit stops it. Temporary objects are queued in one list and erased together
' before the transaction commits.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Public Class SurPondDesign
    '
    Dim FeaOid As ObjectId = ObjectId.Null
    '
    Dim StyDic As Dictionary(Of String, ObjectId)
    '
    Dim ObjKey As String = "SurPndDes"
    '
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' The target must exceed the area shown in FeaAre; with an area of 250.00, any target of
        ' 250 or less is refused.
        If TarVol.Value > DotNetSupp.GenStrings.ToDouble(FeaAre.Text) Then
            Dim VolOid As ObjectId = ObjectId.Null
            Dim FeaOfs As ObjectId = ObjectId.Null
            Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
            Dim CivDB As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim DelOid As New List(Of ObjectId)
            Dim AddPnt As New Point3d
            Dim SetLyr As Boolean = False
            Dim FeaSty As String = "Standard"
            '
            Using CivTrans As Transaction = CivDB.TransactionManager.StartTransaction
                '
                Dim FeaLin As FeatureLine = CivTrans.GetObject(FeaOid, OpenMode.ForRead)
                '
                FeaSty = FeaLin.StyleName
                '
                Dim CurSpa As BlockTableRecord = CivTrans.GetObject(CivDB.CurrentSpaceId, OpenMode.ForWrite)
                '
                Dim OfsFea As List(Of ObjectId) = CivCommon.Get3dOffsets(FeaLin.ObjectId, AddPnt, BegOfs.Value, BegOfs.Value / SidSlp.Value)
                '
                If OfsFea.Count = 1 Then
                    '
                    VolOid = FeaOid
                    ' Get3dOffsets was given distance BegOfs and BegOfs / SidSlp as its second
                    ' value (120 / 6 = 20 with the stored defaults); the search runs only when
                    ' exactly one offset comes back.
                    FeaOfs = OfsFea(0)
                    '
                    ' BUILD THE WORKING SURFACE
                    '
                    Dim TmpSrf As String = PndNam.Text & "-TMP"
                    ' The temporary surface only serves to extract trial contours; its breaklines
                    ' are the offset and the original feature line.
                    Dim TmpSid As New ObjectIdCollection(New ObjectId() {FeaOfs, VolOid})
                    Dim TmpTin As ObjectId = TinSurface.Create(TmpSrf, StyDic(CivCommon.SurfaceStyleBasic(CivDoc)))
                    '
                    Dim TmpOtl As TinSurface = TmpTin.GetObject(OpenMode.ForWrite)
                    ' The weeding angle is shown in degrees and converted back to radians here,
                    ' matching the Rad2Deg conversion in MainForm_Load.
                    TmpOtl.BreaklinesDefinition.AddStandardBreaklines(TmpSid, MidOrd.Value, MaxDis.Value, WedDis.Value, DotNetSupp.GenMath.Deg2Rad(WedAng.Value))
                    If PrxBrk.Checked Then
                        Dim OfsLin As FeatureLine = CivTrans.GetObject(FeaOfs, OpenMode.ForRead)
                        ' Proximity lines pair points by parameter, so both lines need the same
                        ' end parameter; otherwise this step is skipped without a message.
                        If OfsLin.EndParam = FeaLin.EndParam Then
                            Dim PrxLin As New List(Of ObjectId)
                            ' The step is 1, so with EndParam 4 five two-point lines join the
                            ' points at parameters 0 through 4.
                            For PrmVal As Double = 0 To FeaLin.EndParam
                                Dim BegPnt As Point3d = FeaLin.GetPointAtParameter(PrmVal)
                                Dim EndPnt As Point3d = OfsLin.GetPointAtParameter(PrmVal)
                                Dim PrxPln As New Polyline(2)
                                PrxPln.AddVertexAt(0, SupExtPoint3d.To2D(BegPnt), 0, 0, 0)
                                PrxPln.AddVertexAt(1, SupExtPoint3d.To2D(EndPnt), 0, 0, 0)
                                CurSpa.AppendEntity(PrxPln)
                                CivTrans.AddNewlyCreatedDBObject(PrxPln, True)
                                PrxLin.Add(PrxPln.ObjectId)
                            Next
                            TmpOtl.BreaklinesDefinition.AddProximityBreaklines(New ObjectIdCollection(PrxLin.ToArray), MidOrd.Value)
                            ' The helper polylines are needed only while the surface is built, so
                            ' they are queued for erasure.
                            DelOid.AddRange(PrxLin.ToArray)
                        End If
                    End If
                    ' The offset and the temporary surface are erased after the loop, not now,
                    ' because TmpOtl is still used to extract contours.
                    DelOid.Add(FeaOfs)
                    DelOid.Add(TmpTin)
                    TmpOtl.Rebuild()
                    '
                    ' SET INITIAL VOLUME VALUES
                    '
                    Dim OldVol As Double
                    ' OldTop holds the elevation at which OldVol was sampled, so every later
                    ' estimate interpolates from that sample.
                    Dim OldTop As Double = FeaLin.GeometricExtents.MaxPoint.Z
                    Dim Elevat As Double = FeaLin.GeometricExtents.MaxPoint.Z
                    '
                    Dim IntCnt As Integer = 0
                    ' The loop ends only when GotFnd is set: on success, on a contour count other
                    ' than one, or on reaching MaxItr.
                    Dim GotFnd As Boolean = False
                    '
                    While Not GotFnd
                        ' IntCnt grows once per volume surface built, so MaxItr caps the measured
                        ' trials.
                        If IntCnt < MaxItr.Value Then
                            '
                            Dim ConObj As ObjectIdCollection = TmpOtl.ExtractContoursAt(Elevat)
                            ' Exactly one contour is needed to bound the surfaces; zero or several
                            ' stop the search.
                            If ConObj.Count = 1 Then
                                FeaOfs = ConObj(0)
                                Dim PriSrf As String = PndNam.Text & "-PRI"
                                Dim PriSid As New ObjectIdCollection(New ObjectId() {FeaOfs, VolOid})
                                Dim PriTin As ObjectId = TinSurface.Create(PriSrf, StyDic(PriSty.Text))
                                '
                                Dim PriOtl As TinSurface = PriTin.GetObject(OpenMode.ForWrite)
                                PriOtl.BreaklinesDefinition.AddStandardBreaklines(PriSid, MidOrd.Value, MaxDis.Value, WedDis.Value, DotNetSupp.GenMath.Deg2Rad(WedAng.Value))
                                PriOtl.Rebuild()
                                PriOtl.CreateSnapshot()
                                PriOtl.RebuildSnapshot()
                                '
                                Dim SecSrf As String = PndNam.Text & "-SEC"
                                Dim SecTin As ObjectId = TinSurface.Create(SecSrf, StyDic(SecSty.Text))
                                '
                                Dim SecOtl As TinSurface = SecTin.GetObject(OpenMode.ForWrite)
                                ' The secondary surface uses only the contour, while the primary
                                ' also includes the original feature line.
                                Dim SecSid As New ObjectIdCollection(New ObjectId() {FeaOfs})
                                SecOtl.BreaklinesDefinition.AddStandardBreaklines(SecSid, MidOrd.Value, MaxDis.Value, WedDis.Value, DotNetSupp.GenMath.Deg2Rad(WedAng.Value))
                                SecOtl.Rebuild()
                                SecOtl.CreateSnapshot()
                                SecOtl.RebuildSnapshot()
                                '
                                Dim VolSrf As String = PndNam.Text & "-VOL"
                                ' The volume surface takes SecTin as base and PriTin as
                                ' comparison; only the magnitude of its net volume is used below.
                                Dim VolTin As ObjectId = TinVolumeSurface.Create(VolSrf, SecTin, PriTin, StyDic(VolSty.Text))
                                '
                                Dim VolOtl As TinVolumeSurface = VolTin.GetObject(OpenMode.ForWrite)
                                VolOtl.Rebuild()
                                VolOtl.CreateSnapshot()
                                VolOtl.RebuildSnapshot()
                                '
                                IntCnt += 1
                                '
                                Dim IntRed As Boolean = False
                                ' OldVol stays 0 until a positive volume is recorded, so the first
                                ' trial, and any trial measuring zero, only sets the anchor and
                                ' steps up.
                                Dim NewVol As Double = Math.Abs(VolOtl.GetVolumeProperties.UnadjustedNetVolume)
                                Dim NewVar As Double
                                Dim NewTol As Double
                                Dim RelAdd As Double
                                Dim NewHyp As Double
                                Dim NewDif As Double
                                Dim NewPro As Double
                                Dim NewAdd As Double
                                '
                                If OldVol > 0 Then
                                    ' NewTol is the percentage miss: a target of 3000 with NewVol
                                    ' 2990 gives NewVar 1.00334 and NewTol 0.334, which is within
                                    ' the default TolVal of 0.5.
                                    NewVar = TarVol.Value / NewVol
                                    NewTol = System.Math.Abs((1 - Math.Abs(NewVar)) * 100)
                                    If NewTol <= TolVal.Value Then
                                        Dim IntRet As Editor = SupExtEditor.ActEdt
                                        SupExtEditor.EchoString(IntRet, "DS> Final Volume " & NewVol.ToString("0.0") & " (" & DotNetSupp.GenDouble.Variance(NewVol, TarVol.Value).ToString("0.0000") & "% Variance), Elevation " & Elevat.ToString("0.00") & ", in " & IntCnt & " Iterations", True)
                                        '
                                        If PlnWed.Checked Then
                                            ' The extracted contour is opened as a Polyline; on
                                            ' success it is not queued for erasure, so it stays in
                                            ' the drawing as the result.
                                            Dim VolPln As Polyline = CivTrans.GetObject(FeaOfs, OpenMode.ForWrite)
                                            ' The second argument is the weeding angle divided by
                                            ' 5, so 4 degrees becomes 0.8.
                                            SupExtPolyline.Weed(VolPln, WedAng.Value, CDbl(WedAng.Value) / 5, MaxDis.Value)
                                            VolPln.Closed = True
                                        End If
                                        '
                                        If RetSur.Checked = False Then IntRed = True
                                        ' When RetSur is unchecked, IntRed erases the three
                                        ' surfaces below but keeps the contour.
                                        GotFnd = True
                                    Else
                                        ' This discards the contour, then interpolates linearly
                                        ' from the fixed anchor (OldTop, OldVol): with OldTop 100,
                                        ' OldVol 500, a trial at 101 giving 1500 and a target of
                                        ' 3000, NewPro = 2500 / 1000 = 2.5 and the next elevation
                                        ' is 100 + 1 × 2.5 = 102.5.
                                        DelOid.Add(FeaOfs)
                                        '
                                        ' FIND VOLUME HYPOTHENUSE
                                        '
                                        NewHyp = TarVol.Value - OldVol
                                        '
                                        ' FIND DIFFERENCE IN ADDITIONAL PROFILES
                                        '
                                        NewDif = NewVol - OldVol
                                        '
                                        ' FIND CURRENT PERCENTAGE
                                        '
                                        NewPro = NewHyp / NewDif
                                        '
                                        ' GET THE ADDITIONAL ELEVATION
                                        '
                                        NewAdd = Elevat - OldTop
                                        '
                                        RelAdd = NewAdd * NewPro
                                        '
                                        ' FIND NEW ELEVATION
                                        '
                                        Elevat = OldTop + RelAdd
                                        '
                                        IntRed = True
                                    End If
                                Else
                                    ' This records the latest sample as the anchor and tries one
                                    ' unit higher.
                                    OldVol = NewVol
                                    OldTop = Elevat
                                    Elevat += 1
                                    DelOid.Add(FeaOfs)
                                    IntRed = True
                                End If
                                '
                                If IntRed Then
                                    ' Unless the search succeeded with RetSur checked, this
                                    ' trial's surfaces are erased at once so the next trial can
                                    ' reuse the same names.
                                    PriOtl.Erase()
                                    SecOtl.Erase()
                                    VolOtl.Erase()
                                End If
                            Else
                                MsgBox("Contour Extraction Count Error", MsgBoxStyle.Exclamation, "C3DTools")
                                ' Any extracted contours are queued for erasure with the other
                                ' temporary objects.
                                DelOid.AddRange(SupExtObjectId.ToArray(ConObj))
                                GotFnd = True
                            End If
                        Else
                            ' By this point the last trial's surfaces have already been erased, so
                            ' only the queued temporary objects remain to clear.
                            MsgBox("Exceeded " & MaxItr.Value & " Iterations", MsgBoxStyle.Exclamation, "C3DTools")
                            GotFnd = True
                        End If
                    End While
                Else
                    MsgBox("FeatureLine Offset Count Error", MsgBoxStyle.Exclamation, "C3DTools")
                    ' Whatever offsets came back are discarded, and no search is run.
                    DelOid.AddRange(OfsFea.ToArray)
                End If
                ' Every queued temporary object is erased in one pass inside the transaction,
                ' before the commit.
                SupExtDatabase.ObjectErase(CivDB, DelOid)
                CivTrans.Commit()
                If SetLyr Then CivFeature.FeatureAdd(FeaOfs, FeaSit.Text, FeaSty, Nothing)
            End Using
            ' The form closes after any outcome of the search, including the failure messages.
            Me.Close()
        Else
            MsgBox("Target Volume Appears Too Small", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    '
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    '
    Private Sub FeaPik_Click(sender As Object, e As EventArgs) Handles FeaPik.Click
        '
        Dim CivEdt As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim PEO As New PromptEntityOptions(vbLf & "DS> Primary FeatureLine: ")
        PEO.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' True restricts the pick to the FeatureLine class exactly, excluding derived classes.
        PEO.AddAllowedClass(GetType(FeatureLine), True)
        Dim PER As PromptEntityResult = CivEdt.GetEntity(PEO)
        '
        If PER.Status = PromptStatus.OK Then
            Dim CivDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using CivTrx As Transaction = CivDwg.TransactionManager.StartTransaction
                Dim FeaLin As FeatureLine = CivTrx.GetObject(PER.ObjectId, OpenMode.ForRead)
                '
                If FeaLin.Closed Then
                    ' The area feeds both the default target and the size check in Accept_Click,
                    ' so a closed line without area is refused.
                    If FeaLin.Area > 0 Then
                        FeaNam.Text = FeaLin.Name
                        FeaSit.Text = CivFeature.SiteName(FeaLin)
                        FeaAre.Text = FeaLin.Area.ToString("0.00")
                        FeaMin.Text = FeaLin.GeometricExtents.MinPoint.Z.ToString("0.00")
                        FeaMax.Text = FeaLin.GeometricExtents.MaxPoint.Z.ToString("0.00")
                        ' An unnamed feature line gets a name from DateTimeKey, which prefixes
                        ' every surface name Accept_Click creates.
                        PndNam.Text = IIf(FeaLin.Name.Length > 0, FeaLin.Name, DotNetSupp.GenDateTime.DateTimeKey(Nothing))
                        ' The default target is ten times the area, rounded; an area of 250.00
                        ' gives 2500.
                        TarVol.Value = Math.Round(FeaLin.Area * 10, 0)
                        FeaOid = PER.ObjectId
                        Accept.Enabled = True
                        PndNam.SelectAll()
                        PndNam.Focus()
                    Else
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> FeatureLine contains no area!", True)
                    End If
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> FeatureLine must be closed!", True)
                End If
                ' Nothing was changed; committing simply closes the read-only transaction.
                CivTrx.Commit()
            End Using
        End If
    End Sub
    '
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only these seven values are saved; the breakline distances and angle are reread from the
        ' drawing on each load, and the styles reset to the basic style.
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "SidSlp", SidSlp.Value)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "TolVal", TolVal.Value)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "BegOfs", BegOfs.Value)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "MaxItr", MaxItr.Value)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "PrxBrk", PrxBrk.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "PlnWed", PlnWed.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "RetSur", RetSur.Checked)
    End Sub
    '
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Dark theme colours are applied only when the editor reports a dark theme.
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        '
        ' GET THE PREEFRENTIAL SETTINGS
        '
        Dim DefSetting As Autodesk.Civil.Settings.SettingsCmdAddSurfaceBreaklines = CivilApplication.ActiveDocument.Settings.GetSettings(Of Autodesk.Civil.Settings.SettingsCmdAddSurfaceBreaklines)()
        '
        SidSlp.Value = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "SidSlp", 6.0)
        ' The breakline options come from the drawing's add-surface-breaklines command settings,
        ' not from the registry.
        MaxDis.Value = DefSetting.DataOptions.SupplementingDistance.Value
        MidOrd.Value = DefSetting.DataOptions.MidOrdinateDistance.Value
        ' The angle is stored in radians and displayed in degrees; Accept_Click converts it back.
        WedAng.Value = DotNetSupp.GenConvert.Rad2Deg(DefSetting.DataOptions.WeedingAngle.Value)
        WedDis.Value = DefSetting.DataOptions.WeedingDistance.Value
        ' Registry values fall back to these defaults when none are stored.
        BegOfs.Value = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "BegOfs", 120.0)
        TolVal.Value = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "TolVal", 0.5)
        MaxItr.Value = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "MaxItr", 15)
        PrxBrk.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "PrxBrk", True)
        PlnWed.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "PlnWed", True)
        RetSur.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "RetSur", True)
        ' This is called directly because assigning Checked raises CheckedChanged only when the
        ' value changes, which would leave the style controls out of step.
        RetSur_CheckedChanged(Nothing, Nothing)
        '
        ' CREATE STYLES
        '
        Dim StrDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim StrTrx As Transaction = StrDwg.TransactionManager.StartTransaction
        '
        Using StrTrx
            Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
            ' Adding "Border Only" first ensures it appears in StyDic and in the combo boxes.
            If Not CivDoc.Styles.SurfaceStyles.Contains("Border Only") Then CivDoc.Styles.SurfaceStyles.Add("Border Only")
            StyDic = CivCommon.SurfaceStyleDictionary(CivDoc)
            For Each StyKvp As KeyValuePair(Of String, ObjectId) In StyDic
                PriSty.Items.Add(StyKvp.Key)
                SecSty.Items.Add(StyKvp.Key)
                VolSty.Items.Add(StyKvp.Key)
            Next
            '
            PriSty.Text = CivCommon.SurfaceStyleBasic(CivDoc)
            ' All three surfaces default to the basic style, which StyDic must contain for
            ' Accept_Click's lookups.
            SecSty.Text = CivCommon.SurfaceStyleBasic(CivDoc)
            VolSty.Text = CivCommon.SurfaceStyleBasic(CivDoc)
            StrTrx.Commit()
        End Using
        FeaPik.Focus()
    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' The border becomes resizable only after the form is first shown.
        Me.FormBorderStyle = FormBorderStyle.Sizable
    End Sub
    '
    Private Sub RetSur_CheckedChanged(sender As Object, e As EventArgs) Handles RetSur.CheckedChanged
        ' Style choices matter only when surfaces are retained, so they are enabled together with
        ' RetSur.
        PriLbl.Enabled = RetSur.Checked
        PriSty.Enabled = RetSur.Checked
        SecLbl.Enabled = RetSur.Checked
        SecSty.Enabled = RetSur.Checked
        VolLbl.Enabled = RetSur.Checked
        VolSty.Enabled = RetSur.Checked
    End Sub
    '
    '
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' Help is looked up by the same key used for the registry settings.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
End Class
