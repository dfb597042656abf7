' Finds clusters of survey points in a chosen point group, then either merges each cluster into
' one new point or keeps one existing point and deletes the rest. Choosing a group, or changing
' the radius or any option, rebuilds the work grid through GrpLst_SelectedIndexChanged. That
' rebuild also refreshes the TotLst field, which Accept_Click later uses to find points by
' ObjectId. Column 0 of each row holds an action code: A adds a point, C moves an existing point
' and resets its description, X deletes one. Accept_Click applies all rows in one transaction and
' closes the form, while the toolbar handlers only export the grid.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenSystem
Imports DotNetSupp.GenFormat
Imports System.Windows.Forms.DataGridView
Public Class PntEditClusters
    ''' <summary>
    ''' Points of the selected group as read by the last grid rebuild; Accept_Click looks up C-row
    ''' points here by ObjectId, so this list and the grid must come from the same rebuild.
    ''' </summary>
    Private TotLst As System.Collections.Generic.List(Of SurveyPoint)
    ''' <summary>
    ''' Key for the stored radius value in the registry and the name passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "PntEdtClu"
    ''' <summary>
    ''' Walks the grid rows top to bottom. In new-point mode each row becomes one SurveyPoint built
    ''' from its number, new northing, easting and elevation, and description. Otherwise the code in
    ''' column 0 decides, and the ObjectId kept in that cell's Tag identifies the point.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If WrkGrd.Rows.Count > 0 Then
            Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim OldPtoLst As System.Collections.Generic.List(Of ObjectId)
                Dim NewPtoLst As System.Collections.Generic.List(Of SurveyPoint)
                For j As Integer = 0 To WrkGrd.RowCount - 1
                    If PntNew.Checked = True Then
                        Dim FrP As New SurveyPoint
                        FrP.Point = CStr(WrkGrd(1, j).Value)
                        FrP.Northing = CDbl(WrkGrd(5, j).Value)
                        FrP.Easting = CDbl(WrkGrd(6, j).Value)
                        FrP.Elevation = CDbl(WrkGrd(7, j).Value)
                        FrP.RawDescription = CStr(WrkGrd(11, j).Value)
                        FrP.FullDescription = CStr(WrkGrd(11, j).Value)
                        NewPtoLst = New System.Collections.Generic.List(Of SurveyPoint)({FrP})
                        ' Points.Add returns the ids of the points it created; fewer ids than the
                        ' one point passed is reported for that point, and the loop goes on with
                        ' the next row.
                        OldPtoLst = Points.Add(NewPtoLst, True, "")
                        If OldPtoLst.Count < NewPtoLst.Count Then
                            ActEdt.EchoString("DS> Error Adding Point [" & FrP.Point & "]", True)
                        End If
                    Else
                        Dim NewId As ObjectId = CType(WrkGrd(0, j).Tag, Autodesk.AutoCAD.DatabaseServices.ObjectId)
                        Select Case CStr(WrkGrd(0, j).Value)
                            Case "C"
                                ' Overwrites the matching TotLst point's coordinates and
                                ' description with the grid's new values while its point number
                                ' stays the same.
                                Dim OldPto As SurveyPoint = TotLst(PointList.IndexOf(TotLst, NewId))
                                OldPto.Northing = CDbl(WrkGrd(5, j).Value)
                                OldPto.Easting = CDbl(WrkGrd(6, j).Value)
                                OldPto.Elevation = CDbl(WrkGrd(7, j).Value)
                                OldPto.RawDescription = CStr(WrkGrd(11, j).Value)
                                OldPto.FullDescription = CStr(WrkGrd(11, j).Value)
                                Points.Update(OldPto)
                            Case "X"
                                Points.Delete(NewId)
                        End Select
                    End If
                Next
                ' A single commit after the loop, so all adds, updates and deletes land together.
                tr.Commit()
            End Using
            Me.Close()
        Else
            MsgBox("Nothing to Process", vbExclamation, Me.Text)
        End If
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Columns 2 to 4 (old coordinates) and 8 to 10 (azimuth, distance, elevation change) are
    ''' filled only for C and X rows, so they are hidden in new-point mode.
    ''' </summary>
    Private Sub ColumnShow()
        Dim Cols As New System.Collections.Generic.List(Of Integer)({2, 3, 4, 8, 9, 10})
        For Each j As Integer In Cols
            If PntNew.Checked = True Then
                WrkGrd.Columns(j).Visible = False
            Else
                WrkGrd.Columns(j).Visible = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Description matching decides which points may cluster, so the grid is rebuilt; a validated
    ''' radius change does the same.
    ''' </summary>
    Private Sub DesMat_CheckedChanged(sender As Object, e As EventArgs) Handles DesMat.CheckedChanged
        GrpLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    Private Sub FndRad_Validated(sender As Object, e As EventArgs) Handles FndRad.Validated
        GrpLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Rebuilds the grid by greedy clustering. The first remaining point seeds a cluster. Every
    ''' other remaining point closer than the radius to that seed joins it, and with DesMat only if
    ''' its description matches ignoring case; all of them then leave the pool. Distance is measured
    ''' from the seed only: with radius 1.0 and points at 0, 0.8 and 1.6 on a line, the first two
    ''' cluster and the third waits for a later pass.
    ''' </summary>
    Private Sub GrpLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles GrpLst.SelectedIndexChanged
        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
            TotLst = Points.GetGroup(GrpLst.Text)
            ' Works on a copy so that removing clustered points does not shrink TotLst.
            Dim SptTot As New System.Collections.Generic.List(Of SurveyPoint)(TotLst.ToArray)
            WrkGrd.Rows.Clear()
            If SptTot.Count > 0 Then
                WrkGrd.SuspendLayout()
                ' Next free point number; each A row takes one and increments it, so new points
                ' get consecutive numbers.
                Dim Nxt As Integer = Points.GetNext
                Dim SptLst As New System.Collections.Generic.List(Of SurveyPoint)
                Dim Rad As Double = ToDouble(FndRad.Text)
                Cursor = Cursors.WaitCursor
                DoEvents()
                ' A lone leftover point cannot form a cluster, so the loop stops when one remains.
                While SptTot.Count > 1
                    SptLst.Clear()
                    SptLst.Add(SptTot(0))
                    SptTot.Remove(SptLst(0))
                    Dim SptDel As New System.Collections.Generic.List(Of SurveyPoint)
                    Dim Loc As Point3d = SptLst(0).Location
                    For Each Spt As SurveyPoint In SptTot
                        Dim Ok As Boolean = True
                        If DesMat.Checked = True Then
                            If Spt.FullDescription.ToUpper <> SptLst(0).FullDescription.ToUpper Then
                                Ok = False
                            End If
                        End If
                        If Ok = True Then
                            ' The test is strictly less than, so a point exactly at the radius
                            ' does not join.
                            If SupExtMath.Distance(Loc, Spt.Location, False) < Rad Then
                                SptLst.Add(Spt)
                                SptDel.Add(Spt)
                            End If
                        End If
                    Next
                    ' Removal waits until after the For Each because the list being enumerated
                    ' cannot change inside it.
                    If SptDel.Count > 0 Then
                        For Each Spt As SurveyPoint In SptDel
                            SptTot.Remove(Spt)
                        Next
                    End If
                    ' Only clusters of two or more points produce rows; single points are dropped
                    ' without notice.
                    If SptLst.Count > 1 Then
                        Dim Desc As String = ""
                        ' Positions within the cluster of the points PointList reports as lowest
                        ' and highest numbered; OutInx picks the survivor in modify mode, low when
                        ' PntLow is checked and high otherwise.
                        Dim LowInx As Integer = PointList.IndexOf(SptLst, CStr(PointList.LowNumber(SptLst)))
                        Dim HighInx As Integer = PointList.IndexOf(SptLst, CStr(PointList.HighNumber(SptLst)))
                        Dim OutInx As Integer = IIf(PntLow.Checked, LowInx, HighInx)
                        If DesCmb.Checked = True Then
                            For Each Spt As SurveyPoint In SptLst
                                Dim Des As String = Spt.FullDescription.Trim
                                ' Adds each trimmed description not already contained as a
                                ' substring, space separated. For example, TREE OAK followed by
                                ' TREE stays TREE OAK, and an empty description is always skipped
                                ' because every string contains it.
                                If Desc.Contains(Des) = False Then
                                    Desc &= IIf(Desc.Length > 0, " ", "")
                                    Desc &= Spt.FullDescription.Trim
                                End If
                            Next
                        ElseIf DesLon.Checked = True Then
                            Desc = SptLst(LowInx).FullDescription
                        Else
                            Desc = SptLst(HighInx).FullDescription
                        End If
                        ' Bounding box of the cluster; its center, min corner or max corner can
                        ' supply the output position, and the chosen elevation option then sets
                        ' the Z.
                        Dim MatPto As New Extents3d
                        For Each Spt As SurveyPoint In SptLst
                            MatPto.AddPoint(Spt.Location)
                        Next
                        ' CrdAvg takes the extents center, the midpoint of the extremes rather
                        ' than the mean, so X values 0, 0 and 3 give 1.5, not 1.
                        Dim MatCrd As Point3d = SupExtExtents3d.Center(MatPto)
                        Dim SptPto As New Point3d
                        If CrdAvg.Checked = True Then
                            SptPto = MatCrd
                        ElseIf CrdLon.Checked = True Then
                            SptPto = SptLst(LowInx).Location
                        ElseIf CrdHin.Checked = True Then
                            SptPto = SptLst(HighInx).Location
                        ElseIf CrdLov.Checked = True Then
                            SptPto = MatPto.MinPoint
                        ElseIf CrdHiv.Checked = True Then
                            SptPto = MatPto.MaxPoint
                        End If
                        If ElvAvg.Checked = True Then
                            SupExtPoint3d.SetElevAbsolute(SptPto, MatCrd.Z)
                        ElseIf ElvLon.Checked = True Then
                            SupExtPoint3d.SetElevAbsolute(SptPto, SptLst(LowInx).Location.Z)
                        ElseIf ElvHin.Checked = True Then
                            SupExtPoint3d.SetElevAbsolute(SptPto, SptLst(HighInx).Location.Z)
                        ElseIf ElvLov.Checked = True Then
                            SupExtPoint3d.SetElevAbsolute(SptPto, MatPto.MinPoint.Z)
                        ElseIf ElvHiv.Checked = True Then
                            SupExtPoint3d.SetElevAbsolute(SptPto, MatPto.MaxPoint.Z)
                        End If
                        ' New-point mode emits one A row per cluster holding only the next number,
                        ' the new coordinates and the description.
                        If PntNew.Checked = True Then
                            WrkGrd.Rows.Add(New Object() {"A", Nxt.ToString, "", "", "", SptPto.Y, SptPto.X, SptPto.Z, "", "", "", Desc})
                            Nxt += 1
                        Else
                            For l As Integer = 0 To SptLst.Count - 1
                                Dim SptOld As SurveyPoint = SptLst(l)
                                Dim SptOldLoc As Point3d = SptOld.Location
                                ' Points whose number is not numeric get no row, so Accept leaves
                                ' them untouched.
                                If IsNumeric(SptOld.Point) Then
                                    ' The surviving point gets a C row with old and new
                                    ' coordinates plus azimuth, distance and elevation change from
                                    ' old to new; every other member gets a red X row.
                                    If l = OutInx Then
                                        Dim Azm As String = FmtDmsAng(SupExtMath.Azimuth(SptOldLoc, SptPto), 0)
                                        Dim Dis As Double = SupExtMath.Distance(SptOldLoc, SptPto, False)
                                        Dim ElD As Double = SptPto.Z - SptOldLoc.Z
                                        WrkGrd.Rows.Add(New Object() {"C", SptOld.Point, SptOldLoc.Y, SptOldLoc.X, SptOldLoc.Z, SptPto.Y, SptPto.X, SptPto.Z, Azm, Dis, ElD, Desc})
                                    Else
                                        WrkGrd.Rows.Add(New Object() {"X", SptOld.Point, SptOldLoc.Y, SptOldLoc.X, SptOldLoc.Z, "", "", "", "", "", "", Desc})
                                        For cl As Integer = 0 To WrkGrd.Columns.Count - 1
                                            WrkGrd(cl, WrkGrd.RowCount - 1).Style.ForeColor = Color.Red
                                        Next
                                    End If
                                    ' This Tag is the only link Accept_Click has back to the
                                    ' drawing object for C and X rows.
                                    WrkGrd(0, WrkGrd.RowCount - 1).Tag = SptOld.ObjectId
                                End If
                            Next
                        End If
                    End If
                End While
                Cursor = Cursors.Default
                DoEvents()
            End If
            ' Clearing the current cell leaves no row highlighted after a rebuild.
            WrkGrd.CurrentCell = Nothing
            WrkGrd.ResumeLayout()
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Hides the form while Points.GroupMakeTemp runs and shows it again afterwards; when that call
    ''' returns True, TempPointGroup is passed to CheckAdd and then selected.
    ''' </summary>
    Private Sub GrpTmp_Click(sender As Object, e As EventArgs) Handles GrpTmp.Click
        ActEdt.FormHide(Me, False)
        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
            If Points.GroupMakeTemp Then
                GenForms.CheckAdd(GrpLst, "TempPointGroup")
                GrpLst.Text = "TempPointGroup"
            End If
            tr.Commit()
        End Using
        ActEdt.FormShow(Me, False)
    End Sub
    ''' <summary>
    ''' Only the search radius is kept between sessions, stored under ObjKey.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        RegPutValue("C3DTools", ObjKey, "FndRad", FndRad.Text)
    End Sub
    ''' <summary>
    ''' Restores the radius, defaulting to 1.0, before filling the group list, because selecting the
    ''' first group starts a grid build that reads FndRad. Accept is enabled here only when at least
    ''' one group name exists.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If ActEdt.DarkTheme Then
            SetDark(Me, AppUseBlu)
        End If
        If Not System.Diagnostics.Debugger.IsAttached Then
            Me.Text = My.Application.Info.ProductName & " " & Me.Text
        End If
        FndRad.Text = RegGetValue("C3DTools", ObjKey, "FndRad", "1.0")
        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim NamLst As List(Of String) = Points.GroupNames
            If NamLst.Count > 0 Then
                GrpLst.Items.AddRange(NamLst.ToArray)
                PntGrp.Items.AddRange(NamLst.ToArray)
                GrpLst.SelectedIndex = 0
                Accept.Enabled = True
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Every coordinate, elevation, numbering and description option changes the rows, so each
    ''' change rebuilds the whole grid.
    ''' </summary>
    Private Sub ParametersChanged(sender As Object, e As EventArgs) Handles ElvAvg.CheckedChanged, ElvHiv.CheckedChanged, ElvHin.CheckedChanged, ElvLon.CheckedChanged, ElvLov.CheckedChanged, CrdAvg.CheckedChanged, CrdHiv.CheckedChanged, CrdHin.CheckedChanged, CrdLon.CheckedChanged, CrdLov.CheckedChanged, PntHgh.CheckedChanged, PntLow.CheckedChanged, PntNew.CheckedChanged, DesCmb.CheckedChanged, DesHin.CheckedChanged, DesLon.CheckedChanged
        GrpLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' PntNew also fires ParametersChanged; this handler only adjusts column visibility.
    ''' </summary>
    Private Sub PntNew_CheckedChanged(sender As Object, e As EventArgs) Handles PntNew.CheckedChanged
        ColumnShow()
    End Sub
    Private Sub PntLow_CheckedChanged(sender As Object, e As EventArgs) Handles PntLow.CheckedChanged
        ColumnShow()
    End Sub
    Private Sub PntHgh_CheckedChanged(sender As Object, e As EventArgs) Handles PntHgh.CheckedChanged
        ColumnShow()
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ActEdt.ShowHelp(ObjKey)
    End Sub
    ''' <summary>
    ''' The toolbar handlers export the current grid contents and do not change the drawing.
    ''' </summary>
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.SendToClipboard(WrkGrd)
    End Sub
    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(WrkGrd, False)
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
End Class
