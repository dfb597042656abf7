' A dialog that takes a closed outline the user picks in the drawing and cut and fill slopes, and
' passes them to a PadBuilder. The builder sends vectors out from the outline, projects them onto
' the chosen Civil 3D surface and forms a daylight boundary. Accept_Click must call Initialize,
' BuildVectors, ProjectVectors and BuildBoundary in that order before GetPadBase is read.
' Triangles exist only after CalcVolumes has run. An optional jig lets the user drag the pad,
' which changes the same builder. Each drawing helper then writes lines or 3D faces into model
' space in its own transaction and can group them. Form settings are restored on load and saved on
' close.
Imports System.IO
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp

Public Class SurPadDesign
    ''' <summary>
    ''' Only UseUni_SelectedIndexChanged checks this flag. While it is True, setting UseUni.Text
    ''' during load cannot replace the restored slope values with unit defaults.
    ''' </summary>
    Private IsInit As Boolean = True    'kills events until init is complete
    ''' <summary>
    ''' Used both as the settings section name under "C3DTools" and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "SurPadDes"
    ''' <summary>
    ''' One builder serves the whole dialog. The jig changes it in place, so its pad base has to be
    ''' read again after a drag.
    ''' </summary>
    Private BldObj As New PadBuilder

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        'what surface?
        If GenStrings.IsValid(SurNam.Text) = False Then
            MsgBox("No Surface Selected", vbOKOnly + vbExclamation, Text)
            Exit Sub
        End If

        'interactive
        FormHide(ActEdt, Me, False) 'hide form for input

        'define prompts
        Dim PmtEnt As New PromptEntityOptions(vbLf & "DS> Pad Object:")
        PmtEnt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Passing True as the second argument allows only these exact classes, so subclasses are
        ' rejected with the message above.
        PmtEnt.AddAllowedClass(GetType(Polyline), True)
        PmtEnt.AddAllowedClass(GetType(Polyline2d), True)
        PmtEnt.AddAllowedClass(GetType(Polyline3d), True)
        PmtEnt.AddAllowedClass(GetType(FeatureLine), True)
        Dim ResEnt As PromptEntityResult = ActEdt.GetEntity(PmtEnt)
        ' If the pick is cancelled or fails, the form closes and nothing is built.
        If ResEnt.Status <> PromptStatus.OK Then Close() : Exit Sub

        'set regional parameters
        With BldObj
            .AngSpc = ToDouble(AngSpc.Text)
        End With

        '===== normailized slopes
        Select Case UseUni.Text
            Case "Degree"
                BldObj.CutFac = Math.Tan(Deg2Rad(CutSlp.Text))
                BldObj.FilFac = Math.Tan(Deg2Rad(FilSlp.Text))
            Case "Percent"
                ' The text is converted to a number by VB's implicit string arithmetic.
                BldObj.CutFac = CutSlp.Text / 100 'convert to normal percent
                BldObj.FilFac = FilSlp.Text / 100 'convert to normal percent
            Case "Ratio"
                Dim Parts As List(Of String)
                Parts = CutSlp.Text.Split(":").ToList
                BldObj.CutFac = Parts(1) / Parts(0) 'flip and calc slope-offset
                Parts = FilSlp.Text.Split(":").ToList
                BldObj.FilFac = Parts(1) / Parts(0) 'flip and calc slope-offset
        End Select

        BldObj.LinSpc = ToDouble(LinSpc.Text)
        BldObj.VecLen = ToDouble(VecLen.Text)
        BldObj.SurNam = SurNam.Text

        'closed pline boundary?
        Dim GetBnd As Boolean = False
        Dim BndPts3d As New List(Of Point3d)
        Dim FcsLay As ObjectId
        Dim BndLay As ObjectId

        'extract parameters from pline
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim SrcEnt As Entity = ResEnt.ObjectId.GetObject(OpenMode.ForRead)
            ' An open outline is only reported. No geometry is built and the form still closes at
            ' the end.
            If SupExtEntity.IsClosed(SrcEnt) = True Then
                BndPts3d = Vertex3dList.Points(GenFigures.GetData(SrcEnt))
                'new layer
                FcsLay = LayerAdd(ActDbs, SurNam.Text + "-FACES", -1)
                ' Finish faces are drawn on the source outline's layer.
                BndLay = SrcEnt.LayerId

                With BldObj
                    'init base line with selection
                    .Initialize(BndPts3d)

                    'build vectors with new params
                    .BuildVectors()
                    'project vector
                    .ProjectVectors()
                    'create boundary
                    .BuildBoundary()

                    GetBnd = True
                End With
            Else
                EchoString(ActEdt, "DS> Selected Pad Object Is Not Closed !!!", True)
            End If
            ' The transaction is committed even for an open outline. Any layer added above is
            ' kept.
            Trans.Commit()
        End Using

        If GetBnd = True Then
            Dim AcpPad As Boolean = False

            ' This is the pad base before any drag. It is replaced below if the jig is accepted.
            Dim PadPnt3d As List(Of Point3d) = BldObj.GetPadBase

            ' Without interactive mode the builder result is accepted as is. With it, the jig
            ' drags the builder using the chosen colour, and only OK accepts the pad.
            If IntMod.Checked = False Then
                AcpPad = True
            Else
                Dim SurJig As New SurPadDesJig
                SurJig.CalVol = True
                SurJig.SurNam = SurNam.Text
                SurJig.DrwCol = GenStrings.ToInteger(DrgCol.Text)
                Dim PrpRes As PromptResult = SurJig.DragMe(ResEnt.PickedPoint, BldObj)
                If PrpRes.Status = PromptStatus.OK Then
                    PadPnt3d = BldObj.GetPadBase
                    AcpPad = True
                End If
                ' Clears the status text the jig left behind.
                SetStatus(ActEdt, "")
            End If

            If AcpPad = True Then
                ' The faces are made by CalcVolumes, which only the jig's drag has run so far.
                If (DrwFac.Checked Or DrwSur.Checked) And BldObj.GetFinishTri.Count = 0 Then BldObj.CalcVolumes()
                ' Lines take priority over finish faces because of the ElseIf. Ground faces can be
                ' added separately, but DrawOptionChange disables that option while lines are
                ' chosen.
                If DrwLin.Checked = True Then
                    Dim VecLst As List(Of Segment) = BldObj.GetVectors
                    Dim BndLst As List(Of Point3d) = BldObj.GetBoundary
                    DrawLines(PadPnt3d, VecLst, BndLst, ResEnt.ObjectId)
                ElseIf DrwFac.Checked = True Then
                    'finish tin
                    Dim TriLst As List(Of Triangle) = BldObj.GetFinishTri
                    DrawFaces(TriLst, BndLay)
                End If

                If DrwSur.Checked = True Then
                    'ground tin
                    Dim TriLst As List(Of Triangle) = BldObj.GetGroundTri
                    DrawFaces(TriLst, FcsLay)
                End If
            End If

            'results?
            If CalVol.Checked = True And SupExtPoint3d.IsClosed(PadPnt3d) = True Then
                Dim MsgOut As String = vbCrLf

                'show bounds
                Dim ExtPad As Extents3d = SupExtPoint3d.Extents(PadPnt3d)
                ' The report contains a 30-character separator, then the minimum and maximum pad
                ' elevations to one decimal, then one line for each result CalcVolumes returns.
                MsgOut += StrDup(30, "=") + vbCrLf
                MsgOut += "MinElv: " + ExtPad.MinPoint.Z.ToString("0.0") + vbCrLf
                MsgOut += "MaxElv: " + ExtPad.MaxPoint.Z.ToString("0.0")

                'show results
                Dim ResDic As Dictionary(Of String, String) = BldObj.CalcVolumes
                For Each KeyVal As KeyValuePair(Of String, String) In ResDic
                    MsgOut &= IIf(GenStrings.IsValid(MsgOut), vbCrLf, "")
                    MsgOut += KeyVal.Key + ": " + KeyVal.Value
                Next

                EchoString(ActEdt, MsgOut, True)
            End If
        End If

        ' Every path that reaches here closes the dialog, whether or not anything was drawn.
        Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' Drops the builder so nothing from this session is reused.
        BldObj = Nothing
        Close()
    End Sub

    ''' <summary>
    ''' Shared handler for both draw options. When lines are chosen, the ground-surface option is
    ''' cleared and locked.
    ''' </summary>
    Private Sub DrawOptionChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrwFac.CheckedChanged, DrwLin.CheckedChanged
        If DrwLin.Checked = True Then
            DrwSur.Checked = False
            DrwSur.Enabled = False
        Else
            DrwSur.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Values are saved under the same keys and section that MainForm_Load reads, so the next
    ''' session reopens with these settings.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        '=== socket values
        RegPutValue("C3DTools", ObjKey, "VecLen", VecLen.Text)
        RegPutValue("C3DTools", ObjKey, "LinSpc", LinSpc.Text)
        RegPutValue("C3DTools", ObjKey, "AngSpc", AngSpc.Text)
        RegPutValue("C3DTools", ObjKey, "CutSlp", CutSlp.Text)
        RegPutValue("C3DTools", ObjKey, "FilSlp", FilSlp.Text)
        RegPutValue("C3DTools", ObjKey, "UseUni", UseUni.Text)
        RegPutValue("C3DTools", ObjKey, "DrwFac", DrwFac.Checked)
        RegPutValue("C3DTools", ObjKey, "DrwLin", DrwLin.Checked)
        RegPutValue("C3DTools", ObjKey, "DrwSur", DrwSur.Checked)
        RegPutValue("C3DTools", ObjKey, "IntMod", IntMod.Checked)
        RegPutValue("C3DTools", ObjKey, "CalVol", CalVol.Checked)
        RegPutValue("C3DTools", ObjKey, "GrpRes", GrpRes.Checked)
        RegPutValue("C3DTools", ObjKey, "DrgCol", DrgCol.Text)
    End Sub

    ''' <summary>
    ''' IsInit stays True while stored values are restored and is released only at the end.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'dark dialog support
        If DarkTheme(ActEdt) = True Then SetDark(Me, AppUseBlu)

        If System.Diagnostics.Debugger.IsAttached = False Then Text = "C3DTools " + Text

        'specific initialization
        UseUni.Items.AddRange(New String() {"Degree", "Percent", "Ratio"})
        VecLen.Text = RegGetValue("C3DTools", ObjKey, "VecLen", "50.0")
        LinSpc.Text = RegGetValue("C3DTools", ObjKey, "LinSpc", "5.0")
        AngSpc.Text = RegGetValue("C3DTools", ObjKey, "AngSpc", "10.0")
        CutSlp.Text = RegGetValue("C3DTools", ObjKey, "CutSlp", "100.0")
        FilSlp.Text = RegGetValue("C3DTools", ObjKey, "FilSlp", "100.0")
        UseUni.Text = RegGetValue("C3DTools", ObjKey, "UseUni", "Percent")
        DrwFac.Checked = RegGetValue("C3DTools", ObjKey, "DrwFac", False)
        DrwLin.Checked = RegGetValue("C3DTools", ObjKey, "DrwLin", True)
        DrwSur.Checked = RegGetValue("C3DTools", ObjKey, "DrwSur", False)
        IntMod.Checked = RegGetValue("C3DTools", ObjKey, "IntMod", False)
        CalVol.Checked = RegGetValue("C3DTools", ObjKey, "CalVol", False)
        GrpRes.Checked = RegGetValue("C3DTools", ObjKey, "GrpRes", True)
        ' Offers colour indexes 1 to 255 for the drag preview. The default is 8.
        For Mod1 = 1 To 255 : DrgCol.Items.Add(Mod1) : Next
        DrgCol.Text = RegGetValue("C3DTools", ObjKey, "DrgCol", "8")

        'prom table info
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            'get surfaces
            SurNam.Items.AddRange(KeyArray(Surfaces.GetNameDict))

            'default
            If SurNam.Items.Count > 0 Then
                SurNam.Text = SurNam.Items(0)
            Else
                Accept.Enabled = False
            End If

            'use current
            If SurNam.Items.Count > 0 Then
                ' A surface named after the drawing file is preferred. For example, drawing
                ' "Site.dwg" selects surface "Site" if it exists. Otherwise the first surface is
                ' selected.
                Dim CurNam As String = Path.GetFileNameWithoutExtension(ActDbs.Filename)
                If SurNam.Items.Contains(CurNam) = True Then
                    SurNam.Text = CurNam
                Else
                    SurNam.SelectedIndex = 0
                End If
            End If
        End Using
        ' Applies the enable rule for the ground-surface option to the restored checkbox values.
        DrawOptionChange(Nothing, Nothing)

        IsInit = False 'turn events back on
        Accept.Focus()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Switching units resets both slopes to that unit's form of a factor of 1: 45°, 100% or 1:1.
    ''' </summary>
    Private Sub UseUni_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseUni.SelectedIndexChanged
        If IsInit = True Then Exit Sub
        Select Case UseUni.Text
            Case "Degree"
                CutSlp.Text = "45.0"
                FilSlp.Text = "45.0"
            Case "Percent"
                CutSlp.Text = "100.0"
                FilSlp.Text = "100.0"
            Case "Ratio"
                CutSlp.Text = "1:1"
                FilSlp.Text = "1:1"
        End Select
    End Sub

    ''' <summary>
    ''' Runs three transactions in sequence. The first draws the pad, vectors and boundary, copying
    ''' properties from the source entity, and creates the group. The second adds a feature for each
    ''' new entity. The third appends those feature ids to the same group.
    ''' </summary>
    Private Sub DrawLines(ByVal PadLst As List(Of Point3d), ByVal VecLst As List(Of Segment), ByVal BndLst As List(Of Point3d), ByVal PadOid As ObjectId)
        'make group
        Dim NewIds As New List(Of ObjectId)
        ' The first and third transactions share this key to find the same group.
        Dim GrpKey As String = DateTimeKey()
        'draw entities
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            'get new ent and model spc
            Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim SorPad As Entity = PadOid.GetObject(OpenMode.ForWrite)

            'draw pad
            If PadLst IsNot Nothing Then
                ' PadLst is only tested for Nothing. The drawn polyline comes from the builder's
                ' current pad base.
                Dim NewPad As Entity = SupExtPoint3d.ToPolyline(BldObj.GetPadBase)
                NewPad.SetPropertiesFrom(SorPad)
                ModSpc.AppendEntity(NewPad)
                Trans.AddNewlyCreatedDBObject(NewPad, True)
                NewIds.Add(NewPad.ObjectId)
            End If

            '===== vector lines
            For Each SegVec As Segment In VecLst
                Dim NewPts As New List(Of Point3d)(New Point3d() {SegVec.BegPnt, SegVec.EndPnt})
                ' Each vector becomes a two-point 3D polyline. Disposing the wrapper after it is
                ' added leaves the entity in the database once the transaction commits.
                Using Poly3d As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(NewPts), False)
                    Poly3d.SetPropertiesFrom(SorPad)
                    ModSpc.AppendEntity(Poly3d)
                    Trans.AddNewlyCreatedDBObject(Poly3d, True)
                    NewIds.Add(Poly3d.ObjectId)
                End Using
            Next

            '===== boundary
            Using Bound3d As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(BndLst), SupExtPoint3d.IsClosed(BndLst))
                Bound3d.SetPropertiesFrom(SorPad)
                ModSpc.AppendEntity(Bound3d)
                Trans.AddNewlyCreatedDBObject(Bound3d, True)
                NewIds.Add(Bound3d.ObjectId)
            End Using

            'group result
            If GrpRes.Checked = True Then
                Dim GrpDic As DBDictionary = ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)
                ' A selectable group with a timestamped description, stored in the group
                ' dictionary under GrpKey.
                Dim NewGrp As New Group("Added: " + Format(Now), True)
                GrpDic.SetAt(GrpKey, NewGrp)
                ActTrn.AddNewlyCreatedDBObject(NewGrp, True)
                'group
                NewGrp.Append(SupExtObjectId.ToCollection(NewIds))
            End If

            'remove sour
            If PadLst IsNot Nothing Then SorPad.Erase()
            Trans.Commit()
        End Using

        'feature list
        Dim FeaLst As New List(Of ObjectId)
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each CurId As ObjectId In NewIds
                ' Each feature id returned is kept so it can be added to the group afterwards.
                FeaLst.Add(FeatureAdd(CurId, "Common", "Standard", Nothing))
            Next
            Trans.Commit()
        End Using

        If GrpRes.Checked = True Then
            'group result
            If NewIds.Count > 0 And FeaLst.Count > 0 Then
                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim GrpDic As DBDictionary = ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)
                    ' Gets the group created in the first transaction by its key and extends it.
                    Dim NewGrp As Group = Trans.GetObject(GrpDic.Item(GrpKey), OpenMode.ForWrite)
                    'group
                    NewGrp.Append(SupExtObjectId.ToCollection(FeaLst))
                    Trans.Commit()
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each triangle becomes a 3D Face whose fourth vertex repeats the first. Colour is set to 256,
    ''' which is ByLayer. An invalid layer id leaves the database default layer in place.
    ''' </summary>
    Private Sub DrawFaces(ByVal TriLst As List(Of Triangle), ByVal LayOid As ObjectId)
        'make group
        Dim NewIds As New List(Of ObjectId)
        Dim GrpKey As String = DateTimeKey()
        'draw entities
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            'get new ent and model spc
            Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

            '===== surface faces
            For Each CurTri As Triangle In TriLst
                Dim NewFac As New Face
                NewFac.SetDatabaseDefaults()
                NewFac.SetVertexAt(0, CurTri.PointA)
                NewFac.SetVertexAt(1, CurTri.PointB)
                NewFac.SetVertexAt(2, CurTri.PointC)
                NewFac.SetVertexAt(3, CurTri.PointA)
                NewFac.ColorIndex = 256
                If LayOid.IsValid = True Then NewFac.LayerId = LayOid
                ModSpc.AppendEntity(NewFac)
                Trans.AddNewlyCreatedDBObject(NewFac, True)
                NewIds.Add(NewFac.ObjectId)
            Next

            'group result
            If GrpRes.Checked = True Then
                Dim GrpDic As DBDictionary = ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)
                Dim NewGrp As New Group("Added: " + Format(Now), True)
                GrpDic.SetAt(GrpKey, NewGrp)
                ActTrn.AddNewlyCreatedDBObject(NewGrp, True)
                'group
                NewGrp.Append(SupExtObjectId.ToCollection(NewIds))
            End If

            Trans.Commit()
        End Using
    End Sub
End Class
