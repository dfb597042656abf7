' A selection dialog for coordinate systems. A caller may put a system code in PasVal before
' showing the form; after it closes, PasVal holds the accepted code, or an empty string after
' Cancel. Picking a category fills the grid from Systems and builds the unit filter list from the
' rows' units. Each change of grid selection looks up that system's details, shows its codes and
' its geographic and working extents, and draws its bounding box over the world map loaded from
' WorldLL.vec. IsInit suppresses selection handling while the form loads and while the grid is
' refilled, and the window layout and last category are saved to the registry under ObjKey.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

'
Public Class ComSysSelect
    '
    Dim IsInit As Boolean = True
    ''' <summary>
    ''' ObjKey is both the registry subkey for layout values and the help topic passed to ShowHelp.
    ''' </summary>
    Dim ObjKey As String = "SupSysSel"
    ''' <summary>
    ''' The world vector file is looked for next to the application and drawn once in Shown as the
    ''' map background.
    ''' </summary>
    Dim VecFil As String = My.Application.Info.DirectoryPath & "\WorldLL.vec"
    '
    Private Sub Accept_Click(sender As Object, e As EventArgs) _
    Handles Accept.Click
        ' Accept returns the code in column 0 of the current row; with an empty grid PasVal keeps
        ' whatever it held when the form opened.
        If (Me.WrkGrd.RowCount > 0) Then _
        Me.PasVal.Text = Me.WrkGrd.Rows(Me.WrkGrd.CurrentCell.RowIndex).Cells(0).Value
        Me.Close()
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) _
    Handles Cancel.Click
        ' An empty PasVal tells the caller that nothing was chosen.
        Me.PasVal.Text = ""
        Me.Close()
    End Sub
    Private Sub CatLst_SelectedIndexChanged(sender As Object, e As EventArgs) _
    Handles CatLst.SelectedIndexChanged
        '
        If Not IsInit Then
            If CatLst.SelectedIndex > -1 Then
                UniLst.Items.Clear()
                ' The blank first entry of UniLst stands for no unit filter, which
                ' UniLst_SelectedIndexChanged treats as showing all rows.
                UniLst.Items.Add("")
                Me.WrkGrd.SuspendLayout()
                WrkGrd.Rows.Clear()
                ' Auto sizing is switched off while rows are added, so columns are sized once
                ' after the loop rather than after each row.
                For Nc As Integer = 0 To WrkGrd.ColumnCount - 1 _
                Step 1 : WrkGrd.Columns(Nc).AutoSizeMode = _
                DataGridViewAutoSizeColumnMode.None : Next Nc
                ' IsInit is held True so that SelectionChanged events raised by Rows.Add do not
                ' look up and redraw every row.
                IsInit = True
                Dim RecLst As List(Of PrjDatRec) = Systems(CatLst.Text)
                For Each Rec In RecLst
                    Dim Ind As Integer = WrkGrd.Rows.Add(New Object() {Rec.AutCod, _
                    Rec.EpsCod, Rec.DesStr})
                    ' The upper-cased unit is stored in the row Tag for filtering and added to
                    ' UniLst only once, so the list ends up with each distinct unit of the
                    ' category.
                    Dim Unt As String = UnitName(Rec.UniVal).ToUpper
                    If Unt.IsValid Then
                        Me.WrkGrd.Rows(Ind).Tag = Unt
                        If Not Me.UniLst.Items.Contains(Unt) Then
                            Me.UniLst.Items.Add(Unt)
                        End If
                    End If
                Next
                IsInit = False
                WrkGrd.AutoResizeColumns()
                WrkGrd.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                Me.WrkGrd.Rows(0).Selected = True
                Me.WrkGrd.ResumeLayout()
                ' After sorting on column 0 ascending, the selection handler is called directly,
                ' because its events were ignored during the fill.
                SupExtDataGrid.Sort(Me.WrkGrd, 0, "A")
                Me.WrkGrd_SelectionChanged(Nothing, Nothing)
            End If
        End If
        Me.WrkGrd.Focus()
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.FormClosingEventArgs) _
    Handles Me.FormClosing
        ' These values are read back in Load with the current designer values as defaults, so a
        ' first run keeps the designed layout.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "FrmTop", Me.Top)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "FrmLft", Me.Left)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "FrmWid", Me.Width)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "FrmHgt", Me.Height)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SplCon", SplCon.Panel1.Width)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "LstCat", CatLst.Text)
    End Sub
    Private Sub MainForm_Load(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu) : End If
        ' The product prefix is added to the caption only when no debugger is attached.
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & _
        Me.Text
        Me.Left = GenRegistry.RegGetValue("C3DTools", ObjKey, "FrmLft", Me.Left)
        Me.Top = GenRegistry.RegGetValue("C3DTools", ObjKey, "FrmTop", Me.Top)
        Me.Width = GenRegistry.RegGetValue("C3DTools", ObjKey, "FrmWid", Me.Width)
        Me.Height = GenRegistry.RegGetValue("C3DTools", ObjKey, "FrmHgt", Me.Height)
        Me.SplCon.SplitterDistance = GenRegistry.RegGetValue("C3DTools", ObjKey, _
        "SplCon", SplCon.Panel1.Width)
        Me.CatLst.Items.AddRange(Categories.ToArray)
        ' These two units are only placeholders; they are replaced when a category is picked.
        Me.UniLst.Items.AddRange({"FOOT", "METER"})
        ' From here on, category and selection changes are handled.
        IsInit = False
    End Sub
    Private Sub MainForm_Shown(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles Me.Shown
        ' DoEvents lets the form paint before the vector file is loaded and drawn.
        GenSystem.DoEvents()
        ClearAll(DwgVue)
        LoadVectors(DwgVue, VecFil)
        RedrawAll(DwgVue)
        If PasVal.Text.IsValid Then
            ' Setting CatLst.Text to a listed category raises SelectedIndexChanged, which refills
            ' the grid before the search below runs.
            CatLst.Text = FindCategory(PasVal.Text)
            For Idx As Integer = 1 To WrkGrd.RowCount - 1 Step 1
                If WrkGrd.Rows(Idx).Cells(0).Value = PasVal.Text Then
                    ' Setting CurrentCell raises SelectionChanged, which shows the details and
                    ' extent of the matched row.
                    WrkGrd.CurrentCell = WrkGrd(0, Idx)
                    WrkGrd.Rows(Idx).Selected = True
                    WrkGrd.FirstDisplayedScrollingRowIndex = (Idx)
                    Exit For
                End If
            Next Idx
        End If
        GenSystem.DoEvents()
    End Sub
    Private Sub WrkGrd_SelectionChanged(sender As Object, e As EventArgs) _
    Handles WrkGrd.SelectionChanged
        Dim SelNam As String
        '
        If Not IsInit Then
            If Me.WrkGrd.CurrentCell IsNot Nothing Then
                ' Details are looked up by the code in column 0 of the current row.
                SelNam = Me.WrkGrd.Rows(WrkGrd.CurrentCell.RowIndex).Cells(0).Value
                ' show name
                Me.WrkGrd.FirstDisplayedScrollingRowIndex = WrkGrd.CurrentCell.RowIndex
                ' show metadata
                Dim SysDef As PrjDatRec = SystemDetails(SelNam)
                Me.SysNam.Text = SysDef.AutCod
                Me.SysNum.Text = SysDef.EpsCod
                Me.SysRef.Text = SysDef.SysRef
                ' show extent
                Me.LatMin.Text = GenFormat.FmtDmsAng(SysDef.GeoMin.Y, 0)
                Me.LonMin.Text = GenFormat.FmtDmsAng(SysDef.GeoMin.X, 0)
                Me.LatMax.Text = GenFormat.FmtDmsAng(SysDef.GeoMax.Y, 0)
                Me.LonMax.Text = GenFormat.FmtDmsAng(SysDef.GeoMax.X, 0)
                ' show working extent
                If SysDef.CrdMin.Y + SysDef.CrdMax.Y + _
                SysDef.CrdMin.X + SysDef.CrdMax.X > 0 Then
                    ' Reached when the stored working extent sums above zero; an all-zero extent
                    ' goes to the Else branch, which derives one from the geographic corners.
                    Me.NorMin.Text = SysDef.CrdMin.Y.ToString("n0")
                    Me.EasMin.Text = SysDef.CrdMin.X.ToString("n0")
                    Me.NorMax.Text = SysDef.CrdMax.Y.ToString("n0")
                    Me.EasMax.Text = SysDef.CrdMax.X.ToString("n0")
                Else
                    Using Trn As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim LonLat84Min As New Point3d(SysDef.GeoMin.X, SysDef.GeoMin.Y, 0)
                        Dim LonLat84Max As New Point3d(SysDef.GeoMax.X, SysDef.GeoMax.Y, 0)
                        Dim WrkCrdMin, WrkCrdMax As Point3d
                        ' Projected systems ("P") get their lat/long corners transformed from LL84
                        ' into the selected system; geographic ones ("G") show the degrees as they
                        ' are. Any other type leaves both points at the origin, so zeros are
                        ' shown.
                        If SysDef.SysTyp = "P" Then
                            WrkCrdMin = TransformPoint("LL84", SelNam, LonLat84Min)
                            WrkCrdMax = TransformPoint("LL84", SelNam, LonLat84Max)
                        ElseIf SysDef.SysTyp = "G" Then
                            WrkCrdMin = LonLat84Min
                            WrkCrdMax = LonLat84Max
                        End If
                        Me.NorMin.Text = WrkCrdMin.Y.ToString("n0")
                        Me.EasMin.Text = WrkCrdMin.X.ToString("n0")
                        Me.NorMax.Text = WrkCrdMax.Y.ToString("n0")
                        Me.EasMax.Text = WrkCrdMax.X.ToString("n0")
                        Trn.Commit()
                    End Using
                End If
                ' description
                Me.DesVal.Text = SysDef.DesStr
                ' now draw the extents
                Dim Clr As Color = SystemColors.GradientActiveCaption
                ' Colours are written as alpha,R,G,B: the outline is opaque and the fill uses
                ' alpha 75 of the same caption colour.
                Dim Bnd As String = "255," & Clr.R & "," & Clr.G & "," & Clr.B
                Dim Hat As String = "75," & Clr.R & "," & Clr.G & "," & Clr.B
                ClearOverlays(DwgVue)
                ' The view is the system's longitude/latitude box padded by one unit on each side.
                SetWindow(DwgVue, SysDef.GeoMin.X - 1, SysDef.GeoMin.Y - 1, SysDef.GeoMax.X + 1, SysDef.GeoMax.Y + 1)
                ' The overlay spec is pipe-separated: "R", the min and max corners, then the
                ' outline and fill colours.
                AddOverlay(DwgVue, "R|" & SysDef.GeoMin.X & "|" & SysDef.GeoMin.Y & "|" _
                 & SysDef.GeoMax.X & "|" & SysDef.GeoMax.Y & "|" & Bnd & "|" & Hat)
                RedrawAll(DwgVue)
            End If
        End If
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    Private Sub UniLst_SelectedIndexChanged(sender As Object, e As EventArgs) _
    Handles UniLst.SelectedIndexChanged
        If CatLst.SelectedIndex > -1 Then
            Me.WrkGrd.SuspendLayout()
            Dim SelIdx As Integer = -1
            If UniLst.Text.IsValid Then
                For Idx As Integer = 0 To Me.WrkGrd.RowCount - 1 Step 1
                    ' A row stays visible only when its Tag equals the chosen unit, and SelIdx
                    ' records the first visible row for scrolling and selection.
                    Me.WrkGrd.Rows(Idx).Visible = Me.WrkGrd.Rows(Idx).Tag = Me.UniLst.Text
                    If SelIdx = -1 AndAlso Me.WrkGrd.Rows(Idx).Visible Then SelIdx = Idx
                Next Idx
            Else
                For Idx As Integer = 0 To Me.WrkGrd.RowCount - 1 Step 1
                    Me.WrkGrd.Rows(Idx).Visible = True
                Next Idx
                ' An empty unit shows every row and returns to the top.
                SelIdx = 0
            End If
            Me.WrkGrd.FirstDisplayedScrollingRowIndex = SelIdx
            Me.WrkGrd.Rows(SelIdx).Selected = True
            Me.WrkGrd.ResumeLayout()
        Else
            ' With no category chosen, any unit pick is undone.
            Me.UniLst.SelectedIndex = -1
        End If
    End Sub
    Private Sub WktSho_Click(sender As Object, e As EventArgs) _
    Handles WktSho.Click
        If Me.WrkGrd.CurrentCell Is Nothing Then Exit Sub
        Dim CurCrd As String = WrkGrd.Rows(Me.WrkGrd.CurrentCell.RowIndex).Cells(0).Value
        Dim WktInf As String = WktInfo(CurCrd)
        If WktInf.IsValid Then
            ' The WKT text goes to a fixed temp file name, overwritten each time, and is opened
            ' with the shell's default handler for .txt.
            Dim FilLoc As String = System.IO.Path.GetTempPath & "tempfile.txt"
            System.IO.File.WriteAllText(FilLoc, WktInf)
            Process.Start(FilLoc)
        End If
    End Sub
    Private Sub XmlSho_Click(sender As Object, e As EventArgs) _
    Handles XmlSho.Click
        If Me.WrkGrd.CurrentCell Is Nothing Then Exit Sub
        Dim CurCrd As String = WrkGrd.Rows(Me.WrkGrd.CurrentCell.RowIndex).Cells(0).Value
        Dim XmlInf As String = XmlInfo(CurCrd)
        If XmlInf.IsValid Then
            Dim FilLoc As String = System.IO.Path.GetTempPath & "tempfile.xml"
            System.IO.File.WriteAllText(FilLoc, XmlInf)
            ' The XML file is opened in iexplore.exe explicitly rather than through the .xml file
            ' association.
            Process.Start("iexplore.exe", FilLoc)
        End If
    End Sub
    '
End Class
