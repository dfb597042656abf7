' Finds pairs of survey points in the chosen point group that lie within a search radius of each
' other, optionally narrowed by a description pattern, and reports each pair in a grid. The grid
' shows coordinates, or station and offset when an alignment is selected, plus differences,
' azimuth and distance. GenRep_Click fills SvyLst and PrcDic, and TbrLab_Click later reuses both
' to insert a label block at each pair's midpoint, so labels reflect the last report. Changing the
' group or alignment regenerates the report, and the radius and checkbox settings are saved to and
' restored from the registry under ObjKey.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.TransactionManager
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenStrings

Public Class PntInqCompare

    ''' <summary>
    ''' Alignment read by AddRow and GenRep_Click whenever AliLst has a selection. It is set from
    ''' the list or from a pick in the drawing.
    ''' </summary>
    Dim AliInf As New Alignments.AlignInfo
    ''' <summary>
    ''' Serves as the registry section, the help topic and the name of the label block definition.
    ''' </summary>
    Dim ObjKey As String = "PntInqCmp"
    ''' <summary>
    ''' Points of the group from the last report; PrcDic holds only point names, which are turned
    ''' back into points through PointList.IndexOf on this list.
    ''' </summary>
    Dim SvyLst As New List(Of SurveyPoint)

    ''' <summary>
    ''' Key is the point placed first in a matched pair, value is every partner within the radius;
    ''' an empty dictionary means no report rows and no labels.
    ''' </summary>
    Dim PrcDic As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Set at load from the editor theme; GraBak shades alternate base-point groups in the grid.
    ''' </summary>
    Dim NorBak As Color
    Dim GraBak As Color

    ''' <summary>
    ''' Reloads the alignment and regenerates the report so columns switch to station and offset.
    ''' </summary>
    Private Sub AliLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AliLst.SelectedIndexChanged

        ' The transaction is disposed without Commit, so it only scopes the read.
        Using ActDbs().TransactionManager.StartTransaction
            AliInf = Alignments.GetInfo(AliLst.Text)
        End Using

        GenRep.PerformClick()

    End Sub

    ''' <summary>
    ''' Lets the user pick an alignment in the drawing and syncs the list text to the dictionary
    ''' entry whose value is that alignment's ObjectId.
    ''' </summary>
    Private Sub AliPik_Click(sender As Object, e As EventArgs) Handles AliPik.Click

        Dim Opt1 As New PromptEntityOptions(vbLf & "DS> Select Alignment: ")

        Opt1.SetRejectMessage(vbLf & "DS> Selection Error !")

        Dim SelRes As PromptEntityResult = ActEdt().GetEntity(Opt1)

        If SelRes.Status = PromptStatus.OK Then

            Dim EntID As ObjectId = SelRes.ObjectId

            Using ActDbs().TransactionManager.StartTransaction

                AliInf = Alignments.GetInfo(EntID)

                ' An invalid HorOid means the picked entity did not resolve to an alignment, and
                ' nothing changes.
                If AliInf.HorOid.IsValid Then

                    ' First throws if no dictionary entry has this ObjectId.
                    AliLst.Text = Alignments.GetDictionary.First(Function(Kvp) Kvp.Value = AliInf.HorOid).Key
                    EchoString(ActEdt(), "DS> Alignment: " & AliInf.AliNam & " (" & AliInf.BegSta.ToString("0.00") & " > " & AliInf.EndSta.ToString("0.00") & ")", True)

                End If

            End Using

        End If

    End Sub

    Private Sub GenRep_Click(sender As Object, e As EventArgs) Handles GenRep.Click

        Dim MatLst As New List(Of StringPair)

        ' Search radius taken from the text box.
        Dim FndRadVal As Double = ToDouble(FndRad.Text)

        ' Recreated on every run so stale pairs never reach the grid or the labels.
        PrcDic = New Dictionary(Of String, List(Of String))

        Using Trn As Transaction = ActDbs().TransactionManager.StartTransaction

            SvyLst = Points.GetGroup(GrpLst.Text)

            Trn.Commit()

        End Using

        ' With an empty group MatLst stays empty, so the grid is simply cleared below.
        If SvyLst.Count > 0 Then

            Dim TmpDat As Date = Now

            EchoString(ActEdt(), "DS> Comparing (" & SvyLst.Count & ") Total Points ... ", False) : GenSystem.DoEvents()

            ' Every ordered pair is visited, so n points cost n*(n-1) comparisons; 100 points give
            ' 9,900.
            For Each BasPnt In SvyLst

                For Each CmpPnt In SvyLst

                    If Not BasPnt.ObjectId.Equals(CmpPnt.ObjectId) Then

                        ' True by default, so with no pattern every pair passes.
                        Dim SamDesFnd As Boolean = True

                        ' The VB Like pattern is tested against the compared point's description
                        ' only when the base point has a description. For example, "CP*" accepts
                        ' "CP12" and rejects "TBM1".
                        If GenStrings.IsValid(FndLik.Text) Then

                            If GenStrings.IsValid(BasPnt.RawDescription) Then

                                SamDesFnd = CmpPnt.RawDescription Like FndLik.Text

                            End If

                        End If

                        If SamDesFnd Then

                            Dim TmpMat As New StringPair

                            ' When exactly one description contains TopDes, that point becomes
                            ' Item1 on both visits of the pair; otherwise the order follows the
                            ' outer loop.
                            If GenStrings.IsValid(TopDes.Text) Then

                                If CmpPnt.RawDescription.Contains(TopDes.Text) Then

                                    TmpMat.Item1 = CmpPnt.Point
                                    TmpMat.Item2 = BasPnt.Point

                                Else

                                    TmpMat.Item1 = BasPnt.Point
                                    TmpMat.Item2 = CmpPnt.Point

                                End If

                            Else

                                ' Without TopDes, the point that SvyPntComp ranks lower against
                                ' the other goes first.
                                If Points.SvyPntComp(BasPnt, CmpPnt) < 0 Then

                                    TmpMat.Item1 = BasPnt.Point
                                    TmpMat.Item2 = CmpPnt.Point

                                Else

                                    TmpMat.Item1 = CmpPnt.Point
                                    TmpMat.Item2 = BasPnt.Point

                                End If

                            End If

                            ' Already-listed pairs skip the distance calculation.
                            If Not MatLst.Contains(TmpMat) Then

                                Dim TmpDst As Double = Distance(BasPnt.Location, CmpPnt.Location, False)

                                ' Inclusive, so with radius 1.0 points exactly 1.000 apart are
                                ' kept.
                                If TmpDst <= FndRadVal Then

                                    MatLst.Add(TmpMat)

                                End If

                            End If

                        End If

                    End If

                Next
            Next

            EchoString(ActEdt(), "DS> Comparing (" & SvyLst.Count & ") Total Points ... " & Now.Subtract(TmpDat).TotalSeconds.ToString("0.0000 Seconds"), True) : GenSystem.DoEvents()

        End If

        ' Groups pairs by their first point; pairs (A,B), (A,C), (D,E) become A:[B,C] and D:[E].
        For Each TmpPrs In MatLst

            If Not PrcDic.ContainsKey(TmpPrs.Item1) Then

                PrcDic.Add(TmpPrs.Item1, New List(Of String)({TmpPrs.Item2}))

            Else

                PrcDic(TmpPrs.Item1).Add(TmpPrs.Item2)

            End If
        Next

        MatLst.Clear()

        ' Cleared even when nothing matched, so an old report never lingers.
        WrkGrd.Rows.Clear()

        If PrcDic.Count > 0 Then
            Dim TmpDat As Date = Now
            EchoString(ActEdt(), "DS> Generating Report, Please Wait ... ", False) : GenSystem.DoEvents()

            ' No alignment selected means plane coordinates; otherwise columns 1, 2, 5 and 6 are
            ' relabelled for station and offset.
            If AliLst.SelectedIndex = -1 Then
                WrkGrd.Columns(1).HeaderText = "Northing"
                WrkGrd.Columns(2).HeaderText = "Easting"
                WrkGrd.Columns(5).HeaderText = "DeltaX"
                WrkGrd.Columns(6).HeaderText = "DeltaY"
            Else
                WrkGrd.Columns(1).HeaderText = "Station"
                WrkGrd.Columns(2).HeaderText = "Offset"
                WrkGrd.Columns(5).HeaderText = "StaDiff"
                WrkGrd.Columns(6).HeaderText = "OfsDiff"
            End If

            WrkGrd.SuspendLayout()

            ' Toggled after each base point so its block of rows alternates shading with the next.
            Dim GraRow As Boolean = False

            Using Trn As Transaction = ActDbs().TransactionManager.StartTransaction

                For Each TmpPrs In PrcDic

                    ' The base point's own row comes first and leaves the difference columns
                    ' empty.
                    Dim BasPnt As SurveyPoint = SvyLst(PointList.IndexOf(SvyLst, TmpPrs.Key))

                    AddRow(WrkGrd.Rows.Add, BasPnt.Point, BasPnt, GraRow)

                    For Each TmpPnt In TmpPrs.Value

                        Dim CmpPnt As SurveyPoint = SvyLst(PointList.IndexOf(SvyLst, TmpPnt))

                        AddRow(WrkGrd.Rows.Add, BasPnt.Point, CmpPnt, GraRow)

                        If AliLst.SelectedIndex = -1 Then

                            ' Differences are always compared minus base; DeltaX holds easting and
                            ' DeltaY holds northing.
                            WrkGrd(5, WrkGrd.RowCount - 1).Value = GenDouble.Subtract(CmpPnt.Easting, BasPnt.Easting).ToString("0.000")

                            WrkGrd(6, WrkGrd.RowCount - 1).Value = GenDouble.Subtract(CmpPnt.Northing, BasPnt.Northing).ToString("0.000")

                        Else

                            Dim BasChaSta As Double = 0, CmpChaSta As Double = 0
                            Dim BasChaOfs As Double = 0, CmpChaOfs As Double = 0

                            ' Both points must project onto the alignment, or the station and
                            ' offset difference cells stay blank.
                            If Alignments.StationOffset(AliInf.HorOid, BasPnt.Northing, BasPnt.Easting, BasChaSta, BasChaOfs) Then

                                If Alignments.StationOffset(AliInf.HorOid, CmpPnt.Northing, CmpPnt.Easting, CmpChaSta, CmpChaOfs) Then

                                    WrkGrd(5, WrkGrd.RowCount - 1).Value = GenDouble.Subtract(CmpChaSta, BasChaSta).ToString("0.000")

                                    WrkGrd(6, WrkGrd.RowCount - 1).Value = GenDouble.Subtract(CmpChaOfs, BasChaOfs).ToString("0.000")

                                End If

                            End If

                        End If

                        WrkGrd(7, WrkGrd.RowCount - 1).Value = GenDouble.Subtract(CmpPnt.Elevation, BasPnt.Elevation).ToString("0.000")

                        ' Measured from the base point towards the compared point, with the
                        ' azimuth formatted as degrees, minutes and seconds.
                        Dim TmpAzm As Double = Azimuth(BasPnt.Location, CmpPnt.Location)
                        Dim TmpDst As Double = Distance(BasPnt.Location, CmpPnt.Location, False)

                        WrkGrd(8, WrkGrd.RowCount - 1).Value = GenFormat.FmtDmsAng(TmpAzm, 0)

                        WrkGrd(9, WrkGrd.RowCount - 1).Value = Format(TmpDst, "0.000")

                    Next

                    GraRow = Not GraRow

                Next

                Trn.Commit()

            End Using

            ' Sizing once after all rows are added avoids relayout on every insert.
            WrkGrd.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)

            WrkGrd.CurrentCell = Nothing

            WrkGrd.ResumeLayout()

            EchoString(ActEdt(), "DS> Generating Report, Please Wait ... " & Now.Subtract(TmpDat).TotalSeconds.ToString("0.0000 Seconds"), True) : GenSystem.DoEvents()
        End If

    End Sub

    ''' <summary>
    ''' A new group regenerates the report immediately.
    ''' </summary>
    Private Sub GrpLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles GrpLst.SelectedIndexChanged

        GenRep.PerformClick()

    End Sub

    ''' <summary>
    ''' The form is hidden while the temporary group is built, then the new group name is selected.
    ''' </summary>
    Private Sub GrpTmp_Click(sender As Object, e As EventArgs) Handles GrpTmp.Click

        FormHide(ActEdt(), Me, False)

        Using Trn As Transaction = ActDbs().TransactionManager.StartTransaction

            If Points.GroupMakeTemp() Then

                GenForms.CheckAdd(GrpLst, "TempPointGroup")
                GrpLst.Text = "TempPointGroup"

            End If

            Trn.Commit()

        End Using

        FormShow(ActEdt(), Me, False)

    End Sub

    ''' <summary>
    ''' Values are read back in MainForm_Load, where defaults apply when no entry exists yet.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        RegPutValue("C3DTools", ObjKey, "FndRad", FndRad.Text)
        RegPutValue("C3DTools", ObjKey, "ShoNom", ShoNom.Checked)

        RegPutValue("C3DTools", ObjKey, "TbrOld", TbrOld.Checked)

    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' Works regardless of the focused control because Load sets KeyPreview.
        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        NorBak = Color.White
        GraBak = Color.Gainsboro

        If DarkTheme(ActEdt()) Then

            NorBak = Color.FromArgb(50, 50, 50)
            GraBak = Color.Black
            SetDark(Me, AppSupport.AppUseBlu)

        End If

        ' The title prefix appears only outside the debugger.
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        FndRad.Text = RegGetValue("C3DTools", ObjKey, "FndRad", "1.0")
        ShoNom.Checked = RegGetValue("C3DTools", ObjKey, "ShoNom", True)

        TbrOld.Checked = RegGetValue("C3DTools", ObjKey, "TbrOld", True)

        Using Trn As Transaction = ActDbs().TransactionManager.StartTransaction

            ' This local list shadows the combo box, hence Me.AliLst below.
            Dim AliLst As List(Of String) = Alignments.GetList

            If AliLst.Count > 0 Then

                Me.AliLst.Items.AddRange(AliLst.ToArray)

            Else

                ' With no alignments the list stays unselectable, so reports use northing and
                ' easting.
                AliLbl.Enabled = False
                Me.AliLst.Enabled = False
                AliPik.Enabled = False

            End If

            Dim PntLst As List(Of String) = Points.GroupNames

            If PntLst.Count > 0 Then GrpLst.Items.AddRange(PntLst.ToArray)

            Trn.Commit()

        End Using

        Me.KeyPreview = True

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt(), ObjKey)

    End Sub

    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click

        SupExtDataGrid.SendToClipboard(WrkGrd)

    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click

        SupExtDataGrid.SendToExcel(WrkGrd, False)

    End Sub

    ''' <summary>
    ''' Inserts one label block per reported pair at the midpoint, with VERT and HORZ attributes
    ''' giving the northing and easting separation.
    ''' </summary>
    Private Sub TbrLab_Click(sender As Object, e As EventArgs) Handles TbrLab.Click

        If PrcDic.Count > 0 Then

            Dim ObjLst As New List(Of ObjectId)
            ' XData application name that tags every label, so later runs can find and erase them.
            Dim RegKey As String = "DSCS_PNTINQCMP"

            Using Trn As Transaction = ActDbs().TransactionManager.StartTransaction

                Dim BlkTab As BlockTable = DirectCast(ActDbs().BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
                Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs(), OpenMode.ForWrite)

                ' The block definition is created only once per drawing, with two attribute
                ' definitions built by AddStrings.
                If Not BlkTab.Has(ObjKey) Then

                    Using BlkRec As New BlockTableRecord

                        BlkRec.Name = ObjKey

                        BlkTab.Add(BlkRec)
                        Trn.AddNewlyCreatedDBObject(BlkRec, True)

                        Dim AddStr As New List(Of String) From {"TA,0,0.75,0.25,VERT,1.0,BL",
                                                                "TA,0,0.75,-1.25,HORZ,1.0,BL"}

                        AddStrings(BlkRec, AddStr)

                    End Using

                End If

                ' When checked, every entity tagged with RegKey is erased before new labels are
                ' added.
                If TbrOld.Checked Then

                    Dim FilLst As New List(Of TypedValue) From {New TypedValue(DxfCode.ExtendedDataRegAppName, RegKey)}
                    Dim SelFil As New SelectionFilter(FilLst.ToArray)
                    Dim SelRes As PromptSelectionResult = ActEdt().SelectAll(SelFil)

                    ' SelectAll leaves Value as Nothing when no entity matches the filter.
                    If SelRes.Value IsNot Nothing Then ObjectErase(ActDbs(), SelRes.Value.GetObjectIds)

                End If

                For Each TmpPrs In PrcDic

                    Dim BasPnt As SurveyPoint = SvyLst(PointList.IndexOf(SvyLst, TmpPrs.Key))

                    For Each TmpPnt In TmpPrs.Value

                        Dim CmpPnt As SurveyPoint = SvyLst(PointList.IndexOf(SvyLst, TmpPnt))

                        Dim HalPnt As Point3d = HalfWayTo(BasPnt.Location, CmpPnt.Location)

                        ' The signs give the directions. For example, dx = -0.25 and dy = 0.40
                        ' produce HORZ "0.250 W" and VERT "0.400 N".
                        Dim LocDif As Double = GenDouble.Subtract(CmpPnt.Location.X, BasPnt.Location.X)
                        Dim SthDif As Double = GenDouble.Subtract(CmpPnt.Location.Y, BasPnt.Location.Y)
                        Dim EstDir As String = IIf(LocDif > 0, "E", "W")
                        Dim NthDir As String = IIf(SthDif > 0, "N", "S")

                        Dim BlkRec As BlockTableRecord = BlockRecByName(ActDbs(), ObjKey, OpenMode.ForWrite)

                        ' A zero difference leaves its attribute empty instead of showing "0.000
                        ' S" or "0.000 W".
                        Dim AttLst As New Dictionary(Of String, String) From {{"VERT", IIf(Math.Abs(SthDif) > 0, Math.Abs(SthDif).ToString("0.000") & " " & NthDir, "")},
                                                                               {"HORZ", IIf(Math.Abs(LocDif) > 0, Math.Abs(LocDif).ToString("0.000") & " " & EstDir, "")}}

                        ' Labels take the drawing's current text size.
                        Dim TmpRef As BlockReference = AddInsert(ModSpc, BlkRec, HalPnt, ActDbs().Textsize, 0, AttLst)

                        ObjLst.Add(TmpRef.ObjectId)

                    Next

                Next

                ' The application name must be registered before XData using it can be attached.
                RegAppAdd(ActDbs(), RegKey)

                ' The same buffer, holding the app name and an empty string, is assigned to every
                ' new label.
                Using RB As New ResultBuffer

                    RB.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, RegKey))
                    RB.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, ""))

                    For Each Oid In ObjLst

                        Dim TmpEnt As Entity = Oid.GetObject(OpenMode.ForWrite)

                        TmpEnt.XData = RB

                    Next

                End Using

                Trn.Commit()

            End Using

        Else

            ' Labels need a generated report first.
            MsgBox("No calculated points to label !!!", MsgBoxStyle.Information)

        End If

    End Sub

    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click

        SupExtDataGrid.SendToBrowser(WrkGrd)

    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click

        SendToFile(WrkGrd)

    End Sub

    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click

        SendToTable(WrkGrd)

    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click

        SupExtDataGrid.SendToWord(WrkGrd, False)

    End Sub

    ''' <summary>
    ''' Fills the point, location, elevation and description cells of a row. The Tag on column 0
    ''' carries the base point name for every row in its group.
    ''' </summary>
    Sub AddRow(ByVal RowInd As Integer, ByVal BasPnt As String, ByVal SvyPnt As SurveyPoint, ByVal UseGra As Boolean)

        WrkGrd(0, RowInd).Tag = BasPnt
        WrkGrd(0, RowInd).Value = SvyPnt.Point

        If AliLst.SelectedIndex = -1 Then

            WrkGrd(1, RowInd).Value = SvyPnt.Northing.ToString("0.000")
            WrkGrd(2, RowInd).Value = SvyPnt.Easting.ToString("0.000")

        Else

            Dim CurSta As Double = 0, CurOfs As Double = 0

            ' If the point cannot be projected onto the alignment, the station and offset cells
            ' stay blank.
            If Alignments.StationOffset(AliInf.HorOid, SvyPnt.Northing, SvyPnt.Easting, CurSta, CurOfs) Then

                WrkGrd(1, WrkGrd.RowCount - 1).Value = CurSta.ToString("0.000")
                WrkGrd(2, WrkGrd.RowCount - 1).Value = CurOfs.ToString("0.000")

            End If

        End If

        WrkGrd(3, RowInd).Value = SvyPnt.Elevation.ToString("0.000")

        WrkGrd(4, RowInd).Value = SvyPnt.RawDescription

        ' Shades every cell of the row, because styles are set per cell.
        If UseGra Then

            For X = 0 To WrkGrd.Columns.Count - 1

                WrkGrd(X, RowInd).Style.BackColor = GraBak

            Next

        End If

    End Sub


End Class
