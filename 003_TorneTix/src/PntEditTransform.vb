' Previews and applies a planar transformation of a Civil 3D point group. The transformation can
' be a translation, a rotation about a hub, a scaling about a point, or a two-point match that
' combines all three. Each process button turns its inputs into the shared state OldBas, NewBas,
' UseAng and UseScl, shows that state with ShowFactors and rebuilds the ResGrd preview with
' CalcGrid. Control points are looked up by name in AllPts, the whole drawing's points, so they
' need not belong to the chosen group; only the points in GrpPts are moved. Accept writes the
' previewed coordinates back to those points, so a process step must run after the group is
' chosen.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp
Imports [Error] = Autodesk.AutoCAD.Runtime.Exception
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Public Class PntEditTransform
    ''' <summary>
    ''' Source base: every point's azimuth and distance are measured from here in CalcGrid.
    ''' </summary>
    Dim OldBas As Point3d
    ''' <summary>
    ''' Where OldBas lands; the rotate and scale steps set it equal to OldBas so the transform
    ''' pivots on that point.
    ''' </summary>
    Dim NewBas As Point3d
    ''' <summary>
    ''' Turn added to every point's azimuth from OldBas in CalcGrid.
    ''' </summary>
    Dim UseAng As Double = 0.0
    ''' <summary>
    ''' Factor applied to every point's horizontal distance from OldBas.
    ''' </summary>
    Dim UseScl As Double = 1.0
    ''' <summary>
    ''' Every point in the drawing, used to resolve the control point names typed or picked on the
    ''' tabs.
    ''' </summary>
    Dim AllPts As List(Of SurveyPoint)
    ''' <summary>
    ''' Points of the selected group; these are the ones previewed in the grid and updated by
    ''' Accept.
    ''' </summary>
    Dim GrpPts As List(Of SurveyPoint)
    ''' <summary>
    ''' Registry key for the saved options and topic name passed to ShowHelp.
    ''' </summary>
    Dim ObjKey As String = "PntTrnFrm"

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' Rows exist only after a process button has run CalcGrid for the current group, since a
        ' group change clears the grid.
        If ResGrd.RowCount > 0 Then
            Using Tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim ModPts As New List(Of SurveyPoint)
                For Rec As Integer = 0 To (ResGrd.RowCount - 1)
                    ' Each row's Tag holds the point's ObjectId set by CalcGrid; the grid is
                    ' sorted by point name, so rows do not line up with GrpPts by index and the
                    ' point is found by its id instead.
                    Dim RowId As ObjectId = CType(ResGrd.Rows.Item(Rec).Tag, ObjectId)
                    Dim RowIdx As Integer = PointList.IndexOf(GrpPts, RowId)
                    Dim NewPnt As SurveyPoint = GrpPts(RowIdx)
                    ' NewNor, NewEas and NewElv are the new northing (Y), easting (X) and
                    ' elevation columns filled by CalcGrid.
                    NewPnt.Northing = CDbl(ResGrd.Item("NewNor", Rec).Value)
                    NewPnt.Easting = CDbl(ResGrd.Item("NewEas", Rec).Value)
                    NewPnt.Elevation = CDbl(ResGrd.Item("NewElv", Rec).Value)
                    ModPts.Add(NewPnt)
                Next Rec
                ' A failed update is only echoed to the command line; the form still closes and
                ' the transaction is still committed.
                If Points.Update(ModPts) = False Then
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error updating one or more points !!!", True)
                End If
                Close()
                Tx.Commit()
            End Using
        Else
            MsgBox("Nothing to Process", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub


    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub


    Private Sub GrpLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrpLst.SelectedIndexChanged
        Using Tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' DoEvents lets the cursor change repaint before the group is loaded.
            Me.Cursor = Cursors.WaitCursor : GenSystem.DoEvents()
            ' Changing the group clears the preview grid, so a process button must be pressed
            ' again before Accept.
            GrpPts = Points.GetGroup(GrpLst.Text) : ResGrd.Rows.Clear()
            Me.Cursor = Cursors.Default : GenSystem.DoEvents()
        End Using
    End Sub

    Private Sub GrpTmp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrpTmp.Click
        ' The form is hidden while GroupMakeTemp runs and shown again afterwards, whether or not a
        ' group was made.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Using Tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            If Points.GroupMakeTemp() = True Then
                ' The new group's name is put in the list and made the shown choice.
                GenForms.CheckAdd(GrpLst, "TempPointGroup")
                GrpLst.Text = "TempPointGroup"
            End If
            Tx.Commit()
        End Using
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub


    Private Sub MainForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Cancel.Focus()
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saved under the same key and value names that MainForm_Load reads back, so the next
        ' session opens with the same options.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "MatOpt", MatOpt.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "RotOpt", RotOpt.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SclOpt", SclOpt.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "TrnOpt", TrnOpt.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "AdjElv", AdjElv.Checked)
    End Sub


    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If
        If Debugger.IsAttached = False Then
            Me.Text = "C3DTools " & Me.Text
        End If

        ' When nothing is stored, Match and elevation adjustment default to on and Rotate, Scale
        ' and Translate default to off. Setting Checked here fires GrayUnused, which enables the
        ' matching panel.
        MatOpt.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "MatOpt", True))
        RotOpt.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "RotOpt", False))
        SclOpt.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "SclOpt", False))
        TrnOpt.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "TrnOpt", False))
        AdjElv.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "AdjElv", True))

        Using Tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim PntGrps As List(Of String) = Points.GroupNames()
            If PntGrps.Count > 0 Then
                GrpLst.Items.AddRange(PntGrps.ToArray)
                ' Selecting the last group raises GrpLst_SelectedIndexChanged, which loads GrpPts;
                ' Accept stays disabled when the drawing has no groups.
                GrpLst.SelectedIndex = (PntGrps.Count - 1)
                Accept.Enabled = True
            End If

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Drawing Points ... ", False) : GenSystem.DoEvents()
            ' AllPts is the lookup set for every control point named on the tabs.
            AllPts = Points.GetAll()
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Drawing Points ... Done.", True) : GenSystem.DoEvents()
        End Using
        If AllPts.Count = 0 Then
            ' Opacity 0 keeps the empty form from showing behind the message before it closes.
            Me.Opacity = 0
            MsgBox("No Points Found", MsgBoxStyle.Information, Text)
            Me.Close()
        End If

    End Sub


    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub RotPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RotPik.Click
        Using Tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' A cancelled or invalid pick leaves the box unchanged; only a valid pick copies the
            ' point's name in.
            Dim Pik As Points.PickPoint = Points.SelectPoint("DS> Scale Hub Point:", Nothing)
            If Pik.ValPik = True Then
                RotNum.Text = Pik.PntNam
                RotNum.Focus()
            End If
        End Using
    End Sub

    Private Sub RefPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefPik.Click
        Using Tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim Pik As Points.PickPoint = Points.SelectPoint("DS> Scale Hub Point:", Nothing)
            If Pik.ValPik = True Then
                RefNum.Text = Pik.PntNam
                RefNum.Focus()
            End If
        End Using
    End Sub

    Private Sub TarPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarPik.Click
        Using Tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim Pik As Points.PickPoint = Points.SelectPoint("DS> Scale Hub Point:", Nothing)
            If Pik.ValPik = True Then
                TarNum.Text = Pik.PntNam
                TarNum.Focus()
            End If
        End Using
    End Sub

    Private Sub RotPrc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RotPrc.Click
        ' The hub point is required. Rotation is about the hub itself, so below NewBas is set
        ' equal to OldBas and the scale is reset to 1.
        If RotNum.Text.Length > 0 Then
            OldBas = PointList.LocationOf(AllPts, RotNum.Text)
            ' With reference and target point names given, their azimuths from the hub are shown
            ' and the angle between them becomes UseAng.
            If RefNum.Text.Length > 0 And TarNum.Text.Length > 0 Then
                Dim RefPnt As Point3d = PointList.LocationOf(AllPts, RefNum.Text)
                RefAng.Text = CStr(SupExtMath.Azimuth(OldBas, RefPnt))
                Dim TarPnt As Point3d = PointList.LocationOf(AllPts, TarNum.Text)
                TarAng.Text = CStr(SupExtMath.Azimuth(OldBas, TarPnt))
                UseAng = SupExtMath.Angle3P(OldBas, RefPnt, TarPnt, True)
                RotAng.Text = UseAng.ToString
            ElseIf RefAng.Text.Length > 0 And TarAng.Text.Length > 0 Then
                ' Otherwise the typed azimuths become points one unit from the hub, so Angle3P can
                ' measure the same turn. RotAng.Text is not updated in this branch, and if neither
                ' pair is given UseAng keeps its previous value.
                Dim RefPnt As Point3d = SupExtMath.PntPolar(OldBas, CDbl(RefAng.Text), 1.0, Double.MinValue)
                Dim TarPnt As Point3d = SupExtMath.PntPolar(OldBas, CDbl(TarAng.Text), 1.0, Double.MinValue)
                UseAng = SupExtMath.Angle3P(OldBas, RefPnt, TarPnt, True)
            End If
            NewBas = OldBas
            UseScl = 1.0
            ShowFactors()
            CalcGrid()
        End If
    End Sub

    Private Sub SclPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SclPik.Click
        Using Tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim Pik As Points.PickPoint = Points.SelectPoint("DS> Scale Point:", Nothing)
            If Pik.ValPik = True Then
                SclPnt.Text = Pik.PntNam
                SclPnt.Focus()
            End If
        End Using
    End Sub

    Private Sub SclPrc_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SclPnt.GotFocus, SclFac.GotFocus
        ' Selecting all text lets a new value replace the old one; the pick handlers focus the box
        ' after filling it, so a picked name ends up highlighted.
        DirectCast(sender, TextBox).SelectAll()
    End Sub

    Private Sub SclPrc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SclPrc.Click
        If SclPnt.Text.Length > 0 AndAlso SclFac.Text.Length > 0 Then
            OldBas = PointList.LocationOf(AllPts, SclPnt.Text)
            NewBas = OldBas
            ' UseAng is reset so an earlier rotation is not carried into a pure scale. For
            ' example, a factor of 2 moves a point 10 units from the scale point to 20 units along
            ' the same azimuth.
            UseScl = GenStrings.ToDouble(SclFac.Text)
            UseAng = 0.0
            ShowFactors()
            CalcGrid()
        End If
    End Sub

    Private Sub SprPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SprPik.Click
        Using Tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim Pik As Points.PickPoint = Points.SelectPoint("DS> Source Primary Point:", Nothing)
            If Pik.ValPik = True Then
                SrcPri.Text = Pik.PntNam
                SrcPri.Focus()
            End If
        End Using
    End Sub

    Private Sub SsePik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SsePik.Click
        Using Tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim Pik As Points.PickPoint = Points.SelectPoint("DS> Source Secondary Point:", Nothing)
            If Pik.ValPik = True Then
                SrcSec.Text = Pik.PntNam
                SrcSec.Focus()
            End If
        End Using
    End Sub

    Private Sub TprPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TprPik.Click
        Using Tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim Pik As Points.PickPoint = Points.SelectPoint("DS> Target Primary Point:", Nothing)
            If Pik.ValPik = True Then
                TarPri.Text = Pik.PntNam
                TarPri.Focus()
            End If
        End Using
    End Sub

    Private Sub TsePik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TsePik.Click
        Using Tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim Pik As Points.PickPoint = Points.SelectPoint("DS> Target Secondary Point:", Nothing)
            If Pik.ValPik = True Then
                TarSec.Text = Pik.PntNam
                TarSec.Focus()
            End If
        End Using
    End Sub

    Private Sub MatPrc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MatPrc.Click
        If SrcPri.Text.Length > 0 AndAlso SrcSec.Text.Length > 0 AndAlso TarPri.Text.Length > 0 AndAlso TarSec.Text.Length > 0 Then
            OldBas = PointList.LocationOf(AllPts, SrcPri.Text)
            NewBas = PointList.LocationOf(AllPts, TarPri.Text)
            Dim Ssec As Point3d = PointList.LocationOf(AllPts, SrcSec.Text)
            Dim Tsec As Point3d = PointList.LocationOf(AllPts, TarSec.Text)

            ' Scale is the ratio of the target baseline length to the source baseline length:
            ' target points 50 apart matched to source points 25 apart give a UseScl of 2.
            UseScl = SupExtMath.Distance(NewBas, Tsec, False) / SupExtMath.Distance(OldBas, Ssec, False)
            ' The rotation is the clockwise turn from the source direction (primary to secondary) to
            ' the target direction, both laid off from the source primary, as on the Rotate tab.
            UseAng = SupExtMath.Angle3P(OldBas, Ssec, OldBas + (Tsec - NewBas), True)
            ShowFactors()
            CalcGrid()
        End If
    End Sub

    Private Sub MatPrc_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarSec.GotFocus, TarPri.GotFocus, SrcSec.GotFocus, SrcPri.GotFocus
        DirectCast(sender, TextBox).SelectAll()
    End Sub

    Private Sub TrnRpk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrnRpk.Click
        Using Tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim Pik As Points.PickPoint = Points.SelectPoint("DS> Reference Point:", Nothing)
            If Pik.ValPik = True Then
                TrnRef.Text = Pik.PntNam
                TrnRef.Focus()
            End If
        End Using
    End Sub

    Private Sub TrnTap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrnTap.Click
        Using Tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim Pik As Points.PickPoint = Points.SelectPoint("DS> Target Point:", Nothing)
            If Pik.ValPik = True Then
                TrnTar.Text = Pik.PntNam
                TrnTar.Focus()
            End If
        End Using
    End Sub

    Private Sub TrnPrc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrnPrc.Click
        If TrnRef.Text.Length > 0 AndAlso TrnTar.Text.Length > 0 Then
            ' This is a pure shift: with a scale of 1 and no turn, each point keeps its azimuth
            ' and distance, now measured from NewBas instead of OldBas.
            OldBas = PointList.LocationOf(AllPts, TrnRef.Text)
            NewBas = PointList.LocationOf(AllPts, TrnTar.Text)
            UseScl = 1.0
            UseAng = 0.0
            ShowFactors()
            CalcGrid()
        End If
    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        ' The toolbar buttons export the preview grid as it stands, so the output reflects the
        ' last process run.
        SupExtDataGrid.SendToFile(ResGrd)
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.Copy(ResGrd)
    End Sub

    Private Sub TbrBro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        SupExtDataGrid.SendToBrowser(ResGrd)
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(ResGrd)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(ResGrd, False)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(ResGrd, False)
    End Sub

    ''' <summary>
    ''' Rebuilds the preview from the group points' current locations, so each process run starts
    ''' from the stored coordinates and not from an earlier preview.
    ''' </summary>
    Private Sub CalcGrid()

        ResGrd.Rows.Clear()
        ResGrd.Enabled = True

        ResGrd.SuspendLayout()
        ' DltZed is the base elevation change. For example, an OldBas Z of 10 and a NewBas Z of 12
        ' give 2, which is added to every point's elevation when AdjElv is checked; otherwise
        ' elevations stay as they were.
        Dim DltZed As Double = NewBas.Z - OldBas.Z
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Calculating: ", GrpPts.Count)
        For Each Ppt As SurveyPoint In GrpPts
            Dim Loca As Point3d = Ppt.Location
            ' Each point is re-expressed as an azimuth and horizontal distance from OldBas, turned
            ' by UseAng, stretched by UseScl and laid off from NewBas. With OldBas at (100,200),
            ' NewBas at (150,260) and no turn or scale, a point 10 units from OldBas lands 10
            ' units from NewBas on the same azimuth.
            Dim Dir As Double = SupExtMath.Azimuth(OldBas, Loca)
            Dim Dst As Double = SupExtMath.Distance(OldBas, Loca, False)
            Dim DirMdl As Double = Dir + UseAng
            Dim DstMdl As Double = Dst * UseScl
            Dim NewPnt As Point3d = SupExtMath.PntPolar(NewBas, DirMdl, DstMdl, Double.MinValue)
            If AdjElv.Checked = True Then
                SupExtPoint3d.SetElevAbsolute(NewPnt, Loca.Z + DltZed)
            Else
                SupExtPoint3d.SetElevAbsolute(NewPnt, Loca.Z)
            End If
            ' The last three columns describe this point's movement: azimuth in DMS, horizontal
            ' distance, and elevation change from old to new.
            Dim DirRes As Double = SupExtMath.Azimuth(Loca, NewPnt)
            Dim DstRes As Double = SupExtMath.Distance(Loca, NewPnt, False)
            Dim ZedRes As Double = NewPnt.Z - Loca.Z
            ' Columns run point name, old N, E and Z, new N, E and Z, then the movement values;
            ' northing is Y and easting is X.
            Dim NewRow As Integer = ResGrd.Rows.Add(Ppt.Point, Loca.Y, Loca.X, Loca.Z, NewPnt.Y, NewPnt.X, _
                NewPnt.Z, GenFormat.FmtDmsAng(DirRes, 0), DstRes, ZedRes)
            ' The ObjectId tag is what Accept uses to find the point again after the grid is
            ' sorted.
            ResGrd.Rows(NewRow).Tag = Ppt.ObjectId
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
        Next
        ResGrd.AutoResizeColumns()
        ResGrd.CurrentCell = Nothing
        ResGrd.ResumeLayout()
        ' Sorting by column 0 ascending orders the rows by point name once all the tags are in
        ' place.
        SupExtDataGrid.Sort(ResGrd, 0, "A")
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

    End Sub


    Private Sub GrayUnused(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrnOpt.CheckedChanged, SclOpt.CheckedChanged, RotOpt.CheckedChanged, MatOpt.CheckedChanged
        ' Only the checked option's panel and process button are enabled, so only that tab can set
        ' the transform state.
        MatLyo.Enabled = MatOpt.Checked : MatPrc.Enabled = MatOpt.Checked
        RotLyo.Enabled = RotOpt.Checked : RotPrc.Enabled = RotOpt.Checked
        SclLyo.Enabled = SclOpt.Checked : SclPrc.Enabled = SclOpt.Checked
        TrnLyo.Enabled = TrnOpt.Checked : TrnPrc.Enabled = TrnOpt.Checked
    End Sub

    Private Sub ShowFactors()
        ' The base points are shown as northing, easting and elevation (Y, X, Z) to four decimals,
        ' followed by their differences and the scale and rotation from the last process run.
        FacOln.Text = OldBas.Y.ToString("0.0000")
        FacOle.Text = OldBas.X.ToString("0.0000")
        FacOlz.Text = OldBas.Z.ToString("0.0000")
        FacNen.Text = NewBas.Y.ToString("0.0000")
        FacNee.Text = NewBas.X.ToString("0.0000")
        FacNez.Text = NewBas.Z.ToString("0.0000")
        FacVer.Text = Format$(NewBas.Y - OldBas.Y, "0.0000")
        FacHor.Text = Format$(NewBas.X - OldBas.X, "0.0000")
        FacElv.Text = Format$(NewBas.Z - OldBas.Z, "0.0000")
        FacScl.Text = Format$(UseScl, "0.0000")
        FacRot.Text = Format$(UseAng, "0.0000")
    End Sub

End Class
