<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GeoBoreExport
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.HolFrm = New System.Windows.Forms.GroupBox
        Me.HolLst = New System.Windows.Forms.ListBox
        Me.HolTbr = New System.Windows.Forms.ToolStrip
        Me.HolAll = New System.Windows.Forms.ToolStripButton
        Me.HolNon = New System.Windows.Forms.ToolStripButton
        Me.HolUpp = New System.Windows.Forms.ToolStripButton
        Me.HolDnn = New System.Windows.Forms.ToolStripButton
        Me.HdrFrm = New System.Windows.Forms.GroupBox
        Me.HdrLst = New System.Windows.Forms.ListBox
        Me.HdrTbr = New System.Windows.Forms.ToolStrip
        Me.HdrAll = New System.Windows.Forms.ToolStripButton
        Me.HdrNon = New System.Windows.Forms.ToolStripButton
        Me.HdrUpp = New System.Windows.Forms.ToolStripButton
        Me.HdrDnn = New System.Windows.Forms.ToolStripButton
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel
        Me.Accept = New System.Windows.Forms.Button
        Me.Cancel = New System.Windows.Forms.Button
        Me.ShoHlp = New System.Windows.Forms.Button
        Me.PrmFrm = New System.Windows.Forms.GroupBox
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.FmtLbl = New System.Windows.Forms.Label
        Me.OptFil = New System.Windows.Forms.RadioButton
        Me.OptExl = New System.Windows.Forms.RadioButton
        Me.FolVal = New System.Windows.Forms.TextBox
        Me.FolSel = New System.Windows.Forms.Button
        Me.FolLbl = New System.Windows.Forms.Label
        Me.FmtLst = New System.Windows.Forms.ComboBox
        Me.CorFrm = New System.Windows.Forms.GroupBox
        Me.CorLst = New System.Windows.Forms.ListBox
        Me.CorTbr = New System.Windows.Forms.ToolStrip
        Me.SelDwg = New System.Windows.Forms.ToolStripButton
        Me.SelAll = New System.Windows.Forms.ToolStripButton
        Me.SelNon = New System.Windows.Forms.ToolStripButton
        Me.FrmLyo.SuspendLayout()
        Me.HolFrm.SuspendLayout()
        Me.HolTbr.SuspendLayout()
        Me.HdrFrm.SuspendLayout()
        Me.HdrTbr.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.CorFrm.SuspendLayout()
        Me.CorTbr.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.Controls.Add(Me.HolFrm, 1, 1)
        Me.FrmLyo.Controls.Add(Me.HdrFrm, 1, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 3)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.CorFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.Size = New System.Drawing.Size(334, 441)
        '
        'HolFrm
        '
        Me.HolFrm.Controls.Add(Me.HolLst)
        Me.HolFrm.Controls.Add(Me.HolTbr)
        Me.HolFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HolFrm.Location = New System.Drawing.Point(170, 142)
        Me.HolFrm.Name = "HolFrm"
        Me.HolFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.HolFrm.Size = New System.Drawing.Size(161, 133)
        Me.HolFrm.Text = "Borehole"
        '
        'HolLst
        '
        Me.HolLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HolLst.FormattingEnabled = True
        Me.HolLst.Location = New System.Drawing.Point(6, 41)
        Me.HolLst.Name = "HolLst"
        Me.HolLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.HolLst.Size = New System.Drawing.Size(149, 86)
        '
        'HolTbr
        '
        Me.HolTbr.GripMargin = New System.Windows.Forms.Padding(0)
        Me.HolTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.HolTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HolAll, Me.HolNon, Me.HolUpp, Me.HolDnn})
        Me.HolTbr.Location = New System.Drawing.Point(6, 16)
        Me.HolTbr.Name = "HolTbr"
        Me.HolTbr.Padding = New System.Windows.Forms.Padding(0)
        Me.HolTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.HolTbr.Size = New System.Drawing.Size(149, 25)
        '
        'HolAll
        '
        Me.HolAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HolAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.HolAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.HolAll.Name = "HolAll"
        Me.HolAll.Size = New System.Drawing.Size(23, 22)
        Me.HolAll.Tag = "CHECK1"
        Me.HolAll.Text = "Select All"
        '
        'HolNon
        '
        Me.HolNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HolNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.HolNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.HolNon.Name = "HolNon"
        Me.HolNon.Size = New System.Drawing.Size(23, 22)
        Me.HolNon.Tag = "CHECK0"
        Me.HolNon.Text = "Clear All"
        '
        'HolUpp
        '
        Me.HolUpp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HolUpp.Image = Global.TorneTix.My.Resources.Resources.ROWMOVUPP_DK
        Me.HolUpp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.HolUpp.Name = "HolUpp"
        Me.HolUpp.Size = New System.Drawing.Size(23, 22)
        Me.HolUpp.Tag = "ROWMOVUPP"
        Me.HolUpp.Text = "Move Field Up"
        '
        'HolDnn
        '
        Me.HolDnn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HolDnn.Image = Global.TorneTix.My.Resources.Resources.ROWMOVDNN_DK
        Me.HolDnn.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.HolDnn.Name = "HolDnn"
        Me.HolDnn.Size = New System.Drawing.Size(23, 22)
        Me.HolDnn.Tag = "ROWMOVDNN"
        Me.HolDnn.Text = "Move Field Down"
        '
        'HdrFrm
        '
        Me.HdrFrm.Controls.Add(Me.HdrLst)
        Me.HdrFrm.Controls.Add(Me.HdrTbr)
        Me.HdrFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HdrFrm.Location = New System.Drawing.Point(170, 3)
        Me.HdrFrm.Name = "HdrFrm"
        Me.HdrFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.HdrFrm.Size = New System.Drawing.Size(161, 133)
        Me.HdrFrm.Text = "Header"
        '
        'HdrLst
        '
        Me.HdrLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HdrLst.FormattingEnabled = True
        Me.HdrLst.Location = New System.Drawing.Point(6, 41)
        Me.HdrLst.Name = "HdrLst"
        Me.HdrLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.HdrLst.Size = New System.Drawing.Size(149, 86)
        '
        'HdrTbr
        '
        Me.HdrTbr.GripMargin = New System.Windows.Forms.Padding(0)
        Me.HdrTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.HdrTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HdrAll, Me.HdrNon, Me.HdrUpp, Me.HdrDnn})
        Me.HdrTbr.Location = New System.Drawing.Point(6, 16)
        Me.HdrTbr.Name = "HdrTbr"
        Me.HdrTbr.Padding = New System.Windows.Forms.Padding(0)
        Me.HdrTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.HdrTbr.Size = New System.Drawing.Size(149, 25)
        '
        'HdrAll
        '
        Me.HdrAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HdrAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.HdrAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.HdrAll.Name = "HdrAll"
        Me.HdrAll.Size = New System.Drawing.Size(23, 22)
        Me.HdrAll.Tag = "CHECK1"
        Me.HdrAll.Text = "Select All"
        '
        'HdrNon
        '
        Me.HdrNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HdrNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.HdrNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.HdrNon.Name = "HdrNon"
        Me.HdrNon.Size = New System.Drawing.Size(23, 22)
        Me.HdrNon.Tag = "CHECK0"
        Me.HdrNon.Text = "Clear All"
        '
        'HdrUpp
        '
        Me.HdrUpp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HdrUpp.Image = Global.TorneTix.My.Resources.Resources.ROWMOVUPP_DK
        Me.HdrUpp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.HdrUpp.Name = "HdrUpp"
        Me.HdrUpp.Size = New System.Drawing.Size(23, 22)
        Me.HdrUpp.Tag = "ROWMOVUPP"
        Me.HdrUpp.Text = "Move Field Up"
        '
        'HdrDnn
        '
        Me.HdrDnn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HdrDnn.Image = Global.TorneTix.My.Resources.Resources.ROWMOVDNN_DK
        Me.HdrDnn.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.HdrDnn.Name = "HdrDnn"
        Me.HdrDnn.Size = New System.Drawing.Size(23, 22)
        Me.HdrDnn.Tag = "ROWMOVDNN"
        Me.HdrDnn.Text = "Move Field Down"
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnLyo.ColumnCount = 3
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(59, 405)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(215, 33)
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(65, 27)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Location = New System.Drawing.Point(74, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(65, 27)
        Me.Cancel.Text = "Cancel"
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.Location = New System.Drawing.Point(145, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(67, 27)
        Me.ShoHlp.Text = "Help ..."
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = True
        Me.FrmLyo.SetColumnSpan(Me.PrmFrm, 2)
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Location = New System.Drawing.Point(3, 281)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.PrmFrm.Size = New System.Drawing.Size(328, 118)
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.ColumnCount = 3
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.PrmLyo.Controls.Add(Me.FmtLbl, 0, 3)
        Me.PrmLyo.Controls.Add(Me.OptFil, 0, 1)
        Me.PrmLyo.Controls.Add(Me.OptExl, 0, 0)
        Me.PrmLyo.Controls.Add(Me.FolVal, 1, 2)
        Me.PrmLyo.Controls.Add(Me.FolSel, 2, 2)
        Me.PrmLyo.Controls.Add(Me.FolLbl, 0, 2)
        Me.PrmLyo.Controls.Add(Me.FmtLst, 1, 3)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(6, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 4
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrmLyo.Size = New System.Drawing.Size(316, 96)
        '
        'FmtLbl
        '
        Me.FmtLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.FmtLbl.AutoSize = True
        Me.FmtLbl.Location = New System.Drawing.Point(0, 77)
        Me.FmtLbl.Margin = New System.Windows.Forms.Padding(0)
        Me.FmtLbl.Name = "FmtLbl"
        Me.FmtLbl.Size = New System.Drawing.Size(42, 13)
        Me.FmtLbl.Text = "Format:"
        Me.FmtLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OptFil
        '
        Me.OptFil.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.OptFil, 3)
        Me.OptFil.Location = New System.Drawing.Point(3, 26)
        Me.OptFil.Name = "OptFil"
        Me.OptFil.Size = New System.Drawing.Size(152, 17)
        Me.OptFil.Text = "External Data Files (2 Files)"
        '
        'OptExl
        '
        Me.OptExl.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.OptExl, 3)
        Me.OptExl.Location = New System.Drawing.Point(3, 3)
        Me.OptExl.Name = "OptExl"
        Me.OptExl.Size = New System.Drawing.Size(165, 17)
        Me.OptExl.Text = "Excel Spreadsheet (2 Sheets)"
        '
        'FolVal
        '
        Me.FolVal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolVal.Location = New System.Drawing.Point(45, 49)
        Me.FolVal.Name = "FolVal"
        Me.FolVal.ReadOnly = True
        Me.FolVal.Size = New System.Drawing.Size(238, 20)
        '
        'FolSel
        '
        Me.FolSel.Location = New System.Drawing.Point(289, 49)
        Me.FolSel.Name = "FolSel"
        Me.FolSel.Size = New System.Drawing.Size(24, 20)
        Me.FolSel.Text = "..."
        '
        'FolLbl
        '
        Me.FolLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.FolLbl.AutoSize = True
        Me.FolLbl.Location = New System.Drawing.Point(3, 52)
        Me.FolLbl.Margin = New System.Windows.Forms.Padding(0)
        Me.FolLbl.Name = "FolLbl"
        Me.FolLbl.Size = New System.Drawing.Size(39, 13)
        Me.FolLbl.Text = "Folder:"
        Me.FolLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FmtLst
        '
        Me.FmtLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FmtLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FmtLst.FormattingEnabled = True
        Me.FmtLst.Items.AddRange(New Object() {"CSV (Comma Separated Values)", "HTM (Hypertext Markup File)", "XML (Extensible Markup Language)"})
        Me.FmtLst.Location = New System.Drawing.Point(45, 75)
        Me.FmtLst.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.FmtLst.Name = "FmtLst"
        Me.FmtLst.Size = New System.Drawing.Size(238, 21)
        '
        'CorFrm
        '
        Me.CorFrm.Controls.Add(Me.CorLst)
        Me.CorFrm.Controls.Add(Me.CorTbr)
        Me.CorFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CorFrm.Location = New System.Drawing.Point(3, 3)
        Me.CorFrm.Name = "CorFrm"
        Me.CorFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.FrmLyo.SetRowSpan(Me.CorFrm, 2)
        Me.CorFrm.Size = New System.Drawing.Size(161, 272)
        Me.CorFrm.Text = "Holes Found"
        '
        'CorLst
        '
        Me.CorLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CorLst.FormattingEnabled = True
        Me.CorLst.Location = New System.Drawing.Point(6, 41)
        Me.CorLst.Name = "CorLst"
        Me.CorLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.CorLst.Size = New System.Drawing.Size(149, 225)
        '
        'CorTbr
        '
        Me.CorTbr.GripMargin = New System.Windows.Forms.Padding(0)
        Me.CorTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.CorTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelDwg, Me.SelAll, Me.SelNon})
        Me.CorTbr.Location = New System.Drawing.Point(6, 16)
        Me.CorTbr.Name = "CorTbr"
        Me.CorTbr.Padding = New System.Windows.Forms.Padding(0)
        Me.CorTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.CorTbr.Size = New System.Drawing.Size(149, 25)
        '
        'SelDwg
        '
        Me.SelDwg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelDwg.Image = Global.TorneTix.My.Resources.Resources.PICKHOL_DK
        Me.SelDwg.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SelDwg.Name = "SelDwg"
        Me.SelDwg.Size = New System.Drawing.Size(23, 22)
        Me.SelDwg.Tag = "PICKHOL"
        Me.SelDwg.Text = "Select in Drawing"
        '
        'SelAll
        '
        Me.SelAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.SelAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SelAll.Name = "SelAll"
        Me.SelAll.Size = New System.Drawing.Size(23, 22)
        Me.SelAll.Tag = "CHECK1"
        Me.SelAll.Text = "Select All"
        '
        'SelNon
        '
        Me.SelNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.SelNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SelNon.Name = "SelNon"
        Me.SelNon.Size = New System.Drawing.Size(23, 22)
        Me.SelNon.Tag = "CHECK0"
        Me.SelNon.Text = "Clear All"
        '
        'GeoBoreExport
        '
        Me.ClientSize = New System.Drawing.Size(340, 441)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(205, 300)
        Me.Name = "GeoBoreExport"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Borehole Export"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.HolFrm.ResumeLayout(False)
        Me.HolFrm.PerformLayout()
        Me.HolTbr.ResumeLayout(False)
        Me.HolTbr.PerformLayout()
        Me.HdrFrm.ResumeLayout(False)
        Me.HdrFrm.PerformLayout()
        Me.HdrTbr.ResumeLayout(False)
        Me.HdrTbr.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.CorFrm.ResumeLayout(False)
        Me.CorFrm.PerformLayout()
        Me.CorTbr.ResumeLayout(False)
        Me.CorTbr.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FolLbl As System.Windows.Forms.Label
    Friend WithEvents FolVal As System.Windows.Forms.TextBox
    Public WithEvents CorFrm As System.Windows.Forms.GroupBox
    Friend WithEvents CorLst As System.Windows.Forms.ListBox
    Friend WithEvents CorTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents SelDwg As System.Windows.Forms.ToolStripButton
    Friend WithEvents SelAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents SelNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents OptExl As System.Windows.Forms.RadioButton
    Friend WithEvents OptFil As System.Windows.Forms.RadioButton
    Friend WithEvents FolSel As System.Windows.Forms.Button
    Friend WithEvents FmtLbl As System.Windows.Forms.Label
    Friend WithEvents FmtLst As System.Windows.Forms.ComboBox
    Friend WithEvents HolFrm As System.Windows.Forms.GroupBox
    Friend WithEvents HolLst As System.Windows.Forms.ListBox
    Friend WithEvents HolTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents HolAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents HolNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents HolUpp As System.Windows.Forms.ToolStripButton
    Friend WithEvents HolDnn As System.Windows.Forms.ToolStripButton
    Friend WithEvents HdrFrm As System.Windows.Forms.GroupBox
    Friend WithEvents HdrLst As System.Windows.Forms.ListBox
    Friend WithEvents HdrTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents HdrAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents HdrNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents HdrUpp As System.Windows.Forms.ToolStripButton
    Friend WithEvents HdrDnn As System.Windows.Forms.ToolStripButton
End Class
