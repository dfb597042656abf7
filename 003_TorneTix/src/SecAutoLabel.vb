' Builds labelled section views for one alignment from curves tagged with section xdata. Choosing
' an alignment fills the grid with one row for each tagged curve linked to it. Each row holds the
' curve's station, series name, offset range and elevation range, and the first cell's tag keeps
' the curve's ObjectId. Accept groups the checked rows by station and sizes one grid width shared
' by all stations, plus an elevation range for each station. ComDrawing then builds one block per
' station, and the block references are inserted from a picked point inside a single transaction.
' Loading the form fills the alignment and layer lists, and selecting the first alignment triggers
' the first grid fill.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenForms

Public Class SecAutoLabel
    ''' <summary>
    ''' Left and right grid extents, held as positive distances from the alignment. Both are
    ''' recomputed on each Accept and shared by every station's grid and by the spacing of the
    ''' inserted blocks.
    ''' </summary>
    Private MaxLft As Double
    Private MaxRgt As Double
    ''' <summary>
    ''' Replaced whenever another alignment is selected. Its HorOid drives every station/offset
    ''' conversion, and its name goes into the block names.
    ''' </summary>
    Private AliInf As New Alignments.AlignInfo
    ''' <summary>
    ''' Registered application name of the xdata that marks section source curves.
    ''' </summary>
    Private SecTag As String = "DSMW_SECSRC"
    ''' <summary>
    ''' Prefix of every block name built here, and the key passed to the help viewer.
    ''' </summary>
    Private ObjKey As String = "SecAutLbl"

#Region " System Events "

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' A grid with every row unchecked also passes this test. StaRow then stays empty, so only
        ' the point prompt runs before the form closes.
        If SecGrd.RowCount > 0 Then
            Dim HgtVal As Double = ToDouble(TxtHgt.Text)
            Dim HorVal As Double = ToDouble(HorInt.Text)
            Dim VerVal As Double = ToDouble(VerInt.Text)
            Dim SclVal As Double = ToDouble(VerScl.Text)
            ' HorVal and VerVal are divisors in the rounding below and set the grid spacing, so
            ' zero or negative values are refused.
            If HgtVal <= 0 Or HorVal <= 0 Or VerVal <= 0 Or SclVal <= 0 Then
                MsgBox("Text Height, Intervals and Exaggeration Must Be Positive", MsgBoxStyle.Exclamation, Me.Text) : Exit Sub
            End If

            ' The widths typed in Grid Left / Grid Right, widened to the checked series' farthest
            ' offsets on each side and rounded up to the horizontal interval, are every grid's limits.
            MaxLft = ToDouble(GrdLft.Text)
            MaxRgt = ToDouble(GrdRgt.Text)
            ' Keyed by station, so the SortedDictionary yields stations in ascending order. Rows
            ' sharing a station value share one list and therefore one block.
            Dim StaRow As New SortedDictionary(Of Double, List(Of DataGridViewRow))
            For Each Row As DataGridViewRow In SecGrd.Rows
                If CBool(Row.Cells(0).Value) Then
                    ' Cell 3 holds the curve's smallest offset, which is negative on the left, so
                    ' negating it gives a left distance. For example, Grid Left 10 with an offset
                    ' of -23.4 gives 23.4.
                    MaxLft = Math.Max(MaxLft, -CDbl(Row.Cells(3).Value))
                    MaxRgt = Math.Max(MaxRgt, CDbl(Row.Cells(4).Value))
                    If Not StaRow.ContainsKey(CDbl(Row.Cells(1).Value)) Then StaRow.Add(CDbl(Row.Cells(1).Value), New List(Of DataGridViewRow))
                    StaRow(CDbl(Row.Cells(1).Value)).Add(Row)
                End If
            Next
            ' Rounds up to whole intervals. Continuing the example, 23.4 with an interval of 5
            ' gives Ceiling(4.68)*5 = 25.
            MaxLft = Math.Ceiling(MaxLft / HorVal) * HorVal
            MaxRgt = Math.Ceiling(MaxRgt / HorVal) * HorVal

            ' Each station's sections go left to right from the picked point, one grid apart.
            FormHide(ActEdt, Me)
            ' The form is hidden so the drawing can be picked. A cancelled pick skips all drawing
            ' but still reaches Me.Close.
            Dim PntRes As PromptPointResult = ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> Pick Lower Left Point:"))
            If PntRes.Status = PromptStatus.OK Then
                Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim Spc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    ' LayerAdd gets or creates the typed layer, and its record's name is what the
                    ' drawing calls use.
                    Dim GrdNam As String = CType(LayerAdd(ActDbs, GrdLay.Text).GetObject(OpenMode.ForRead), LayerTableRecord).Name
                    Dim TxtNam As String = CType(LayerAdd(ActDbs, TxtLay.Text).GetObject(OpenMode.ForRead), LayerTableRecord).Name
                    Dim SerLst As New List(Of String)

                    For StaIdx As Integer = 0 To StaRow.Count - 1
                        Dim Stat As Double = StaRow.Keys.ElementAt(StaIdx)
                        ' Each station's elevation range runs from the lowest cell 5 to the
                        ' highest cell 6 among its rows, snapped outward to the vertical interval.
                        ' For example, 101.3 with an interval of 2 gives Floor(50.65)*2 = 100.
                        Dim MinLvl As Double = Math.Floor(StaRow(Stat).Min(Function(Row) CDbl(Row.Cells(5).Value)) / VerVal) * VerVal
                        Dim MaxLvl As Double = Math.Ceiling(StaRow(Stat).Max(Function(Row) CDbl(Row.Cells(6).Value)) / VerVal) * VerVal

                        ' One block a station: its grid, each checked series as offset / elevation
                        ' (source handle kept for ProLabSlp) and the station below.
                        Dim BlkNam As String = ObjKey & " " & AliInf.AliNam & " " & Format(Stat, "0.00")
                        ComDrawing.DrawInit(BlkNam, SclVal)
                        ComDrawing.DrawSetParms(GrdNam, TxtNam, HgtVal)
                        ' Corners are in offset/elevation units with the left side negative; the
                        ' third point carries the X and Y spacing.
                        ComDrawing.DrawGrid(BlkNam, New Point3d(-MaxLft, MinLvl, 0), New Point3d(MaxRgt, MaxLvl, 0), New Point3d(HorVal, VerVal, 0))
                        For Each Row As DataGridViewRow In StaRow(Stat)
                            Dim Oid As ObjectId = CType(Row.Cells(0).Tag, ObjectId)
                            Dim PntLst As New List(Of Point2d)
                            For Each Pt3D As Point3d In SupExtCurve.Points(CType(Oid.GetObject(OpenMode.ForRead), Curve))
                                Dim Sta, Off As Double
                                ' Only points that StationOffset can project are kept, with offset
                                ' as X and the point's Z as Y. The returned station is not used.
                                If Alignments.StationOffset(AliInf.HorOid, Pt3D.Y, Pt3D.X, Sta, Off) Then PntLst.Add(New Point2d(Off, Pt3D.Z))
                            Next
                            ' Each series keeps one colour (1, 2, 3 ...) through all stations.
                            If Not SerLst.Contains(CStr(Row.Cells(2).Value)) Then SerLst.Add(CStr(Row.Cells(2).Value))
                            ComDrawing.DrawView(BlkNam, PntLst, SerLst.IndexOf(CStr(Row.Cells(2).Value)) + 1, Oid)
                        Next
                        ' X is the midpoint between -MaxLft and MaxRgt, so -25 and 30 give 2.5.
                        ' The text hangs three text heights below the lowest grid line.
                        ComDrawing.DrawLabel(BlkNam, Format(Stat, MapDefault.AliStaFmt), New Point3d((MaxRgt - MaxLft) / 2, MinLvl - HgtVal * 3, 0), HgtVal, AttachmentPoint.TopCenter)

                        ' Each step is the grid width plus two horizontal intervals, so 25 + 30 +
                        ' 2*5 = 65 per station index. All blocks share the picked Y.
                        Dim InsPnt As New Point3d(PntRes.Value.X + StaIdx * (MaxLft + MaxRgt + HorVal * 2), PntRes.Value.Y, 0)
                        ' The block definition just built by ComDrawing is looked up by name to
                        ' reference it.
                        Dim BlkRef As New BlockReference(InsPnt, BlockRecByName(ActDbs, BlkNam, OpenMode.ForRead).ObjectId)
                        BlkRef.SetDatabaseDefaults()
                        Spc.AppendEntity(BlkRef)
                        tr.AddNewlyCreatedDBObject(BlkRef, True)
                    Next

                    ' Committed once after all stations, so every block and reference is added
                    ' together.
                    tr.Commit()
                End Using
            End If
            Me.Close()
        Else
            MsgBox("No Section Series Defined", MsgBoxStyle.Exclamation, Me.Text) : Exit Sub
        End If

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub AliLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged
        ' Cleared first so rows from a previously selected alignment never remain.
        SecGrd.Rows.Clear()

        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
            AliInf = Alignments.GetInfo(AliLst.Text)
            If AliInf.HorOid.IsValid Then
                CenBeg.Text = Format(AliInf.BegSta, MapDefault.AliStaFmt)

                ' Without the registered application, no entity can carry the tag, so the search
                ' is skipped.
                If HasAppId(ActDbs, SecTag) Then
                    Dim tvCol As New List(Of TypedValue)
                    tvCol.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, SecTag))

                    Dim Fil As New SelectionFilter(tvCol.ToArray)

                    ' Selects every entity carrying SecTag xdata. Value is Nothing when nothing
                    ' matches.
                    Dim Pmt As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(tvCol.ToArray))
                    If Pmt.Value IsNot Nothing Then
                        For Each Oid As ObjectId In Pmt.Value.GetObjectIds
                            Dim Ent As Entity = Oid.GetObject(OpenMode.ForRead)
                            If XdataNames(Ent).Contains(SecTag) Then
                                Dim Rtn As Boolean = False

                                Dim Dat As Array = Ent.GetXDataForApplication(SecTag).AsArray

                                ' The third xdata item identifies the alignment either by name,
                                ' compared case-insensitively, or by handle.
                                If CType(Dat(2), TypedValue).TypeCode = DxfCode.ExtendedDataAsciiString Then      '// Alignment Name
                                    If CType(Dat(2), TypedValue).Value.ToString.ToUpper = AliInf.AliNam.ToUpper Then
                                        Rtn = True
                                    End If
                                ElseIf CType(Dat(2), TypedValue).TypeCode = DxfCode.ExtendedDataHandle Then  '// Alignment Oid
                                    Dim AliOid As String = CType(Dat(2), TypedValue).Value.ToString
                                    ' The handle arrives as a hex string and is parsed to compare
                                    ' against the alignment handle's value.
                                    Dim AliHnd As Long = Long.Parse(AliOid, Globalization.NumberStyles.HexNumber)
                                    If AliHnd = AliInf.HorOid.Handle.Value Then
                                        Rtn = True
                                    End If
                                End If

                                If Rtn Then
                                    Dim Crv As Curve = Ent
                                    Dim SrfNam As String = CType(Dat(3), TypedValue).Value.ToString
                                    Dim SrfSta As String = CType(Dat(4), TypedValue).Value.ToString
                                    ' Station text in plus form loses its plus sign, so "1+234.56"
                                    ' reads as 1234.56.
                                    Dim Stat As Double = ToDouble(SrfSta.Replace("+", ""))

                                    ' The loop leaves ColLft as the smallest offset, ColRgt as the
                                    ' lowest elevation, MinLvl as the largest offset and MaxLvl as
                                    ' the highest elevation.
                                    Dim ColLft As Double = Double.MaxValue
                                    Dim ColRgt As Double = Double.MaxValue
                                    Dim MinLvl As Double = Double.MinValue
                                    Dim MaxLvl As Double = Double.MinValue

                                    For Each Pt3D As Point3d In SupExtCurve.Points(Crv)
                                        Dim Sta, Off As Double
                                        If Alignments.StationOffset(AliInf.HorOid, Pt3D.Y, Pt3D.X, Sta, Off) Then
                                            ColLft = Math.Min(ColLft, Off)
                                            ColRgt = Math.Min(ColRgt, Pt3D.Z)
                                            MinLvl = Math.Max(MinLvl, Off)
                                            MaxLvl = Math.Max(MaxLvl, Pt3D.Z)
                                        End If
                                    Next

                                    ' Cells 3 to 6 therefore hold smallest offset, largest offset,
                                    ' lowest elevation and highest elevation, the order Accept
                                    ' reads. Every row starts checked.
                                    SecGrd.Rows.Add(New Object() {True, Stat, SrfNam, ColLft, MinLvl, ColRgt, MaxLvl})
                                    ' The curve's ObjectId rides on the checkbox cell's tag so
                                    ' Accept can reopen the curve.
                                    SecGrd(0, SecGrd.RowCount - 1).Tag = Oid
                                End If
                            End If
                        Next
                    End If
                End If

                ' Enabled for any valid alignment, even with no rows, because Accept reports an
                ' empty grid itself.
                Accept.Enabled = True
            End If
            tr.Commit()

            ' Sorts by the station column in ascending order.
            SupExtDataGrid.Sort(SecGrd, 1, "A")
        End Using

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppSupport.AppUseBlu)

        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AliLst As List(Of String) = Alignments.GetList
            If AliLst.Count > 0 Then
                Me.AliLst.Items.AddRange(AliLst.ToArray)
                ' Setting the index fires SelectedIndexChanged, so the grid is filled for the
                ' first alignment during loading.
                Me.AliLst.SelectedIndex = 0
            End If

            Dim LayLst As List(Of String) = LayerList(ActDbs, False)
            Me.GrdLay.Items.AddRange(LayLst.ToArray)
            Me.TxtLay.Items.AddRange(LayLst.ToArray)

            tr.Commit()
        End Using
    End Sub

    Private Sub SecGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecGrd.CurrentCellDirtyStateChanged
        ' Commits checkbox clicks at once, so cell 0's value is current when Accept reads it.
        If SecGrd.IsCurrentCellDirty Then SecGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' ObjKey doubles as the help topic key.
        ShowHelp(ActEdt, ObjKey)
    End Sub

#End Region

End Class
