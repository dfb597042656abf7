' Sweeps a cross-section template, drawn as a block, along a picked path curve and draws a 3D
' polyline for each station. The block's rays can extend each section to where they meet the named
' surface. The form fills the block and surface lists and restores the interval and grouping
' settings from the registry. Accept then works in three transactions: it builds the sections and
' longitudinal lines, passes each new polyline to CivFeature.FeatureAdd, and appends the returned
' ids to the group made in the first one. Closing by either button writes the settings back.
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms
Imports DotNetSupp
Imports SupExtensions
Imports System.Drawing
Imports Autodesk.Civil.DatabaseServices
Imports System.Math
Imports System.IO
Imports Autodesk.Civil.DataShortcuts

Public Class SurTplDesign
    '
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Serves both as the registry subkey for the saved settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "SurTplDes"
    '
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' A surface and a block must both be chosen. Otherwise a message names the missing one and
        ' the form stays open.
        If GenStrings.IsValid(SurNam.Text) Then
            If GenStrings.IsValid(BlkLst.Text) Then
                FormHide(ActEdt, Me, False)
                Dim EdnOpt As New PromptEntityOptions(vbLf & "DS> Path Object:")
                EdnOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
                EdnOpt.AddAllowedClass(GetType(Polyline), True)
                EdnOpt.AddAllowedClass(GetType(Polyline2d), True)
                EdnOpt.AddAllowedClass(GetType(Polyline3d), True)
                EdnOpt.AddAllowedClass(GetType(FeatureLine), True)
                Dim EdnRes As PromptEntityResult = ActEdt().GetEntity(EdnOpt)
                If EdnRes.Status = PromptStatus.OK Then
                    Dim ObjRes As New List(Of ObjectId)
                    ' Taken once, before any transaction, so the group created in the first
                    ' transaction can be reopened under the same key in the third.
                    Dim GrpKey As String = DateTimeKey(Nothing)
                    Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim BlkSps As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                        Dim CurEnt As Entity = EdnRes.ObjectId.GetObject(OpenMode.ForRead)
                        Dim BlkRec As BlockTableRecord = BlockRecByName(ActDbs, BlkLst.Text, OpenMode.ForRead)
                        Dim BlkPtc As New List(Of Point2d)
                        Dim BlkNtt As New Dictionary(Of String, Point2d)
                        Dim BlkLin As New List(Of KeyValuePair(Of Point2d, Point2d))
                        ' The block definition is read as a template. Vertices of every polyline
                        ' are appended in block order as (offset, height) pairs, each MText tags a
                        ' vertex by its text, and each ray gives a slope from its base point.
                        ' Other entity types are ignored.
                        For Each ObjIds As ObjectId In BlkRec
                            Dim SubEnt As Entity = ObjIds.GetObject(OpenMode.ForRead)
                            If TypeOf SubEnt Is MText Then
                                Dim SubMtx As MText = SubEnt
                                BlkNtt.Add(SubMtx.Text, SupExtPoint3d.To2D(SubMtx.Location))
                            ElseIf TypeOf SubEnt Is Polyline Then
                                Dim SubPol As Polyline = SubEnt
                                For Each CurPnt As Point3d In SupExtCurve.Points(SubPol)
                                    BlkPtc.Add(New Point2d(CurPnt.X, CurPnt.Y))
                                Next
                            ElseIf TypeOf SubEnt Is Ray Then
                                Dim SubRay As Ray = SubEnt
                                BlkLin.Add(New KeyValuePair(Of Point2d, Point2d)(SupExtPoint3d.To2D(SubRay.BasePoint), SupExtPoint3d.To2D(SubRay.SecondPoint)))
                            End If
                        Next
                        ' With fewer than two template vertices no geometry is built, but the
                        ' group is still made if grouping is checked.
                        If BlkPtc.Count > 1 Then
                            Dim OffCrv As Curve = CurEnt
                            Dim OffFlt As Curve = SupExtCurve.Flattened(OffCrv)
                            Dim OffLen As Double = SupExtCurve.Length2D(OffFlt)
                            ' Converting to Integer rounds, so the target interval is adjusted to
                            ' divide the path evenly. A 97-unit path with a target of 10 gives 10
                            ' steps of 9.7, and a 94-unit path gives 9 steps of about 10.44.
                            Dim OffStp As Integer = OffLen / TarInt.Value
                            Dim OffInt As Double = OffLen / OffStp
                            Dim NttPfx As String = DateTimeKey(Nothing) & "-"
                            Dim BlkCol As New Dictionary(Of String, List(Of Point3d))
                            ' The bar counts OffStp steps, while the loop visits one more station
                            ' because it starts at distance zero.
                            ProgressInit(ActEdt, "Evaluating:", OffLen / OffInt)
                            ' The summed steps can land a hair past the end (10 x 9.7 > 97), so the end
                            ' gets 0.005 to spare, within which PointAtDist gives the end point.
                            For OffDst As Double = 0 To OffLen + 0.005 Step OffInt
                                ' Stations are measured in plan on the flattened copy; the
                                ' original curve's point seen from above the station gives its
                                ' elevation.
                                Dim PthPnt As Point3d = SupExtCurve.PointAtDist(OffFlt, OffDst, True)
                                Dim DirAng As Double = SupExtCurve.DirectionAtPoint(OffFlt, PthPnt, 0.01)
                                Dim SrfPnt As Point3d = OffCrv.GetClosestPointTo(PthPnt, Vector3d.ZAxis, False)
                                ' Angles are handled in degrees: the two sideways directions are
                                ' the path direction turned by 270 and by 90.
                                Dim LftAng As Double = DirAng + 270
                                Dim RgtAng As Double = DirAng + 90
                                Dim TemPts As New List(Of Point3d)
                                For Each BlkPnt As Point2d In BlkPtc
                                    Dim TemPnt As New Point3d
                                    ' Template X is the sideways offset and Y is added to the path
                                    ' elevation. A vertex at (-3, 0.5), on a path point at
                                    ' elevation 100, lands 3 units out along LftAng at elevation
                                    ' 100.5.
                                    If BlkPnt.X = 0 Then TemPnt = SrfPnt
                                    If BlkPnt.X < 0 Then TemPnt = PntPolar(SrfPnt, LftAng, Abs(BlkPnt.X), Double.MinValue)
                                    If BlkPnt.X > 0 Then TemPnt = PntPolar(SrfPnt, RgtAng, Abs(BlkPnt.X), Double.MinValue)
                                    SetElevAbsolute(TemPnt, SrfPnt.Z + BlkPnt.Y)
                                    ' A vertex that equals a tagged MText location is collected
                                    ' under that text, one point per station. Each tag therefore
                                    ' later becomes a longitudinal line.
                                    If BlkNtt.Count > 0 Then
                                        For Each BlkEnt As KeyValuePair(Of String, Point2d) In BlkNtt
                                            Dim KeyStr As String = NttPfx & BlkEnt.Key
                                            If BlkEnt.Value.Equals(BlkPnt) Then
                                                If Not BlkCol.ContainsKey(KeyStr) Then
                                                    BlkCol.Add(KeyStr, New List(Of Point3d)({TemPnt}))
                                                Else
                                                    BlkCol(KeyStr).Add(TemPnt)
                                                End If
                                            End If
                                        Next
                                    End If
                                    TemPts.Add(TemPnt)
                                Next
                                ' Rays are projected 100 plan units out. A ray from (5, 0) to (7,
                                ' -1) has slope -1/2, so its far point is 100 units along RgtAng
                                ' and 50 below the vertex, and the surface is searched between the
                                ' two points.
                                Dim VerOfs As Double = 100
                                ' Rays start from the template's vertices as placed, whatever hits are
                                ' inserted before them.
                                Dim TplPts As New List(Of Point3d)(TemPts)
                                For Each BlkLnt As KeyValuePair(Of Point2d, Point2d) In BlkLin
                                    Dim FrsPnt As Point2d = BlkLnt.Key
                                    Dim SecPnt As Point2d = BlkLnt.Value
                                    Dim CurIdx As Integer = -1
                                    Dim CurAng As Double = 0
                                    ' The ray's direction picks the side. A ray pointing to lower
                                    ' X uses LftAng and the first vertex at its base point; one
                                    ' pointing to higher X uses RgtAng and the last such vertex. A
                                    ' vertical ray leaves CurIdx at -1 and is skipped, as is a ray
                                    ' whose base point matches no vertex.
                                    If SecPnt.X < FrsPnt.X Then
                                        CurAng = LftAng
                                        CurIdx = BlkPtc.IndexOf(FrsPnt)
                                    ElseIf SecPnt.X > FrsPnt.X Then
                                        CurAng = RgtAng
                                        CurIdx = BlkPtc.LastIndexOf(FrsPnt)
                                    End If
                                    If CurIdx > -1 Then
                                        Dim FrsPtf As Point3d = TplPts(CurIdx)
                                        Dim FrsElv As Double = Surfaces.ElevAtPoint(FrsPtf, SurNam.Text)
                                        Dim CurDif As Double = FrsElv - FrsPtf.Z
                                        Dim DltYs As Double = SecPnt.Y - FrsPnt.Y
                                        Dim DltXs As Double = SecPnt.X - FrsPnt.X
                                        Dim VerAng As Double = DltYs / Abs(DltXs)
                                        Dim VerRat As Double = VerOfs * VerAng
                                        Dim SecPtf As Point3d = PntPolar(FrsPtf, CurAng, VerOfs, FrsPtf.Z + VerRat)
                                        Dim TstPnt As Point3d = Surfaces.Intersection(SurNam.Text, FrsPtf, SecPtf)
                                        ' Nothing here means the default Point3d, so only another
                                        ' result counts as a hit. Hits are kept only for rays from
                                        ' the first or last template vertex. They extend the
                                        ' section at its start or end and feed the LFT and RGT
                                        ' longitudinal lines.
                                        If Not TstPnt.Equals(Nothing) Then
                                            If CurIdx = 0 Then
                                                TemPts.Insert(0, TstPnt)
                                                Dim NttKey As String = NttPfx & "LFT"
                                                If Not BlkCol.ContainsKey(NttKey) Then
                                                    BlkCol.Add(NttKey, New List(Of Point3d)({TstPnt}))
                                                Else
                                                    BlkCol(NttKey).Add(TstPnt)
                                                End If
                                            ElseIf CurIdx = BlkPtc.Count - 1 Then
                                                TemPts.Add(TstPnt)
                                                Dim NttKey As String = NttPfx & "RGT"
                                                If Not BlkCol.ContainsKey(NttKey) Then
                                                    BlkCol.Add(NttKey, New List(Of Point3d)({TstPnt}))
                                                Else
                                                    BlkCol(NttKey).Add(TstPnt)
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                                ' Points on one plan spot (to 5 places) collapse to the first, keeping the section's own order
                                ' (left hit, template, right hit); it then runs toward increasing X, or either way where X ties.
                                TemPts = TemPts.GroupBy(Function(TemPnt) SupExtPoint2d.Rounded(SupExtPoint3d.To2D(TemPnt), 5)).Select(Function(TemGrp) TemGrp.First).ToList
                                If TemPts(0).X > TemPts(TemPts.Count - 1).X Then TemPts.Reverse()
                                ' A section reduced to a single point by the merge is not drawn.
                                If TemPts.Count > 1 Then
                                    Using CurPly As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(TemPts), False)
                                        CurPly.SetDatabaseDefaults()
                                        ' New lines take their layer and other properties from the
                                        ' picked path.
                                        CurPly.SetPropertiesFrom(CurEnt)
                                        BlkSps.AppendEntity(CurPly)
                                        AcTrans.AddNewlyCreatedDBObject(CurPly, True)
                                        ObjRes.Add(CurPly.ObjectId)
                                    End Using
                                End If
                                ProgressBump(ActEdt)
                                DoEvents()
                            Next
                            ProgressStop(ActEdt)
                            ' Each tag, and each side's surface hits, becomes one 3D polyline
                            ' through its points in station order, but only when it has at least
                            ' two points.
                            For Each NttCol As KeyValuePair(Of String, List(Of Point3d)) In BlkCol
                                If NttCol.Value.Count > 1 Then
                                    Using CurPly As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(NttCol.Value), False)
                                        CurPly.SetDatabaseDefaults()
                                        CurPly.SetPropertiesFrom(CurEnt)
                                        BlkSps.AppendEntity(CurPly)
                                        AcTrans.AddNewlyCreatedDBObject(CurPly, True)
                                        ObjRes.Add(CurPly.ObjectId)
                                    End Using
                                End If
                            Next
                        End If
                        '
                        If GrpRes.Checked Then
                            Dim AllIds As ObjectIdCollection = SupExtObjectId.ToCollection(ObjRes)
                            AllIds.Add(EdnRes.ObjectId)
                            Dim GrpDic As DBDictionary = ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)
                            Dim ObjGrp As New Group("Added: " & Format(Now, ""), True)
                            GrpDic.SetAt(GrpKey, ObjGrp)
                            ActTrn.AddNewlyCreatedDBObject(ObjGrp, True)
                            ObjGrp.Append(SupExtObjectId.ToCollection(ObjRes))
                        End If
                        '
                        AcTrans.Commit()
                    End Using
                    ' Runs after the polylines are committed. The id returned by
                    ' CivFeature.FeatureAdd for each polyline is kept for the group.
                    Dim ExtRes As New List(Of ObjectId)
                    Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                        For Each ObjIds As ObjectId In ObjRes
                            ExtRes.Add(CivFeature.FeatureAdd(ObjIds, "Common", "Standard", Nothing))
                        Next
                        AcTrans.Commit()
                    End Using
                    If GrpRes.Checked Then
                        ' Reopens the group by GrpKey. That group exists only if the first
                        ' transaction created it, which it does whenever GrpRes is checked.
                        If ObjRes.Count > 0 And ExtRes.Count > 0 Then
                            Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                                Dim GrpDic As DBDictionary = ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)
                                Dim ObjGrp As Group = AcTrans.GetObject(GrpDic(GrpKey), OpenMode.ForWrite)
                                ObjGrp.Append(SupExtObjectId.ToCollection(ExtRes))
                                AcTrans.Commit()
                            End Using
                        End If
                    End If
                End If
                ' The form closes whether or not a path was picked.
                Me.Close()
            Else
                MsgBox("No Block Selected", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox("No Surface Selected", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub BlkLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BlkLst.SelectedIndexChanged
        If Not IsInit Then
            Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim BlkRec As BlockTableRecord = BlockRecByName(ActDbs, BlkLst.Text, OpenMode.ForRead)
                ' AutoCAD gets a rendered capture sized to the picture box, and BricsCAD shows the
                ' block's stored icon stretched to fit. Under any other product the preview is
                ' left unchanged.
                If ProductType(ActEdt) = ProductEnum.AutoCAD Then
                    PrvImg.Image = SupExtBlockRec.ImageCapture(BlkRec, PrvImg.Width, PrvImg.Height, 0.95)
                ElseIf ProductType(ActEdt) = ProductEnum.BricsCAD Then
                    PrvImg.Image = BlkRec.PreviewIcon
                    PrvImg.SizeMode = PictureBoxSizeMode.StretchImage
                End If
                AcTrans.Commit()
            End Using
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs after both Accept and Cancel, so the interval and the grouping choice persist either
    ''' way.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("C3DTools", ObjKey, "TarInt", TarInt.Value)
        RegPutValue("C3DTools", ObjKey, "GrpRes", GrpRes.Checked)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) = True Then Call SetDark(Me, AppUseBlu)
        ' The title gets its prefix only when no debugger is attached.
        If System.Diagnostics.Debugger.IsAttached = False Then Me.Text = "C3DTools " & Me.Text
        ' On first use, with nothing stored yet, the interval defaults to 10 and grouping to off.
        TarInt.Value = RegGetValue("C3DTools", ObjKey, "TarInt", 10.0)
        GrpRes.Checked = RegGetValue("C3DTools", ObjKey, "GrpRes", False)
        Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            BlkLst.Items.AddRange(BlockList(ActDbs, False, False).ToArray)
            SurNam.Items.AddRange(SupExtDictionary.KeyArray(Surfaces.GetNameDict))
            ' The first surface is preselected, but no block is, so the preview stays empty until
            ' the user picks one. Accept is disabled if either list is empty.
            If SurNam.Items.Count > 0 Then
                SurNam.Text = SurNam.Items(0)
            Else
                Accept.Enabled = False
            End If
            If BlkLst.Items.Count = 0 Then
                Accept.Enabled = False
            End If
            AcTrans.Commit()
        End Using
        ' Cleared last, so that only choices made by the user refresh the preview.
        IsInit = False
        Accept.Focus()
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' Opens the help under the same key used for the registry settings.
        ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
