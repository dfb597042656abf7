Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenForms

Public Class SecAutoLabel
    Private MaxLft As Double
    Private MaxRgt As Double
    Private AliInf As New Alignments.AlignInfo
    Private SecTag As String = "DSMW_SECSRC"
    Private ObjKey As String = "SecAutLbl"

#Region " System Events "

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        If SecGrd.RowCount > 0 Then
            Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim Spc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                tr.Commit()
            End Using
            Me.Close()
        Else
            MsgBox("No Section Series Defined", MsgBoxStyle.Exclamation, Me.Text) : Exit Sub
        End If

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub AliLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged
        SecGrd.Rows.Clear()

        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
            AliInf = Alignments.GetInfo(AliLst.Text)
            If AliInf.HorOid.IsValid Then
                CenBeg.Text = Format(AliInf.BegSta, MapDefault.AliStaFmt)

                If HasAppId(ActDbs, SecTag) Then
                    Dim tvCol As New List(Of TypedValue)
                    tvCol.Add(New TypedValue(1001, SecTag))

                    Dim Fil As New SelectionFilter(tvCol.ToArray)

                    Dim Pmt As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(tvCol.ToArray))
                    ' Value is Nothing when no entity carries the tag.
                    If Pmt.Value IsNot Nothing Then
                        For Each Oid As ObjectId In Pmt.Value.GetObjectIds
                            Dim Ent As Entity = Oid.GetObject(OpenMode.ForRead)
                            If XdataNames(Ent).Contains(SecTag) Then
                                Dim Rtn As Boolean = False

                                ' Xdata layout read here: item 2 holds the alignment as a name
                                ' (1000) or a hex handle (1005), item 3 the series name and item 4
                                ' the station text.
                                Dim Dat As Array = Ent.GetXDataForApplication(SecTag).AsArray

                                If CType(Dat(2), TypedValue).TypeCode = 1000 Then      '// Alignment Name
                                    ' Alignment names are compared without regard to case.
                                    If CType(Dat(2), TypedValue).Value.ToString.ToUpper = AliLst.Text.ToUpper Then
                                        Rtn = True
                                    End If
                                ElseIf CType(Dat(2), TypedValue).TypeCode = 1005 Then  '// Alignment Oid
                                    Dim AliOid As String = CType(Dat(2), TypedValue).Value.ToString
                                    Dim AliHnd As Long = Integer.Parse(AliOid, Globalization.NumberStyles.HexNumber)
                                    If AliHnd = AliInf.HorOid.Handle.Value Then
                                        Rtn = True
                                    End If
                                End If

                                If Rtn Then
                                    Dim Crv As Curve = Ent
                                    Dim SrfNam As String = CType(Dat(3), TypedValue).Value.ToString
                                    Dim SrfSta As String = CType(Dat(4), TypedValue).Value.ToString
                                    ' Station text such as "12+34.56" becomes 1234.56 once the
                                    ' plus sign is removed.
                                    Dim Stat As Double = ToDouble(SrfSta.Replace("+", ""))

                                    ' Accumulators start at the extremes so the first point
                                    ' replaces them. Points that StationOffset cannot place are
                                    ' skipped, and if none can be placed the extremes stay in the
                                    ' row.
                                    Dim ColLft As Double = Double.MaxValue
                                    Dim ColRgt As Double = Double.MaxValue
                                    Dim MinLvl As Double = Double.MinValue
                                    Dim MaxLvl As Double = Double.MinValue

                                    For Each Pt3D As Point3d In SupExtCurve.Points(Crv)
                                        Dim Sta, Off As Double
                                        ' StationOffset takes Y before X.
                                        If Alignments.StationOffset(AliInf.HorOid, Pt3D.Y, Pt3D.X, Sta, Off) Then
                                            ColLft = Math.Min(ColLft, Off)
                                            ColRgt = Math.Min(ColRgt, Pt3D.Z)
                                            MinLvl = Math.Max(MinLvl, Off)
                                            MaxLvl = Math.Max(MaxLvl, Pt3D.Z)
                                        End If
                                    Next

                                    SecGrd.Rows.Add(New Object() {True, Stat, SrfNam, ColLft, MinLvl, ColRgt, MaxLvl})
                                    ' AllowUserToAddRows is off, so there is no placeholder row
                                    ' and RowCount - 1 is the row just added. The ObjectId rides
                                    ' in the Tag of its first cell and moves with the row when the
                                    ' grid is sorted.
                                    SecGrd(0, SecGrd.RowCount - 1).Tag = Oid
                                End If
                            End If
                        Next
                    End If
                End If

                ' Accept is enabled for any valid alignment, even with no rows, so Accept_Click
                ' must still check RowCount.
                Accept.Enabled = True
            End If
            tr.Commit()

            SupExtDataGrid.Sort(SecGrd, 1, "A")
        End Using

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppSupport.AppUseBlu)

        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Setting SelectedIndex here raises SelectedIndexChanged, which fills the grid during
            ' load. The list is sorted, so the first name alphabetically is picked.
            Dim AliLst As List(Of String) = Alignments.GetList
            If AliLst.Count > 0 Then
                Me.AliLst.Items.AddRange(AliLst.ToArray)
                Me.AliLst.SelectedIndex = 0
            End If

            Dim LayLst As List(Of String) = LayerList(ActDbs, False)
            Me.GrdLay.Items.AddRange(LayLst.ToArray)
            Me.TxtLay.Items.AddRange(LayLst.ToArray)

            tr.Commit()
        End Using
    End Sub

    Private Sub SecGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecGrd.CurrentCellDirtyStateChanged
        ' Committing at once makes a checkbox toggle count before the cell loses focus.
        If SecGrd.IsCurrentCellDirty Then SecGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

#End Region

End Class
