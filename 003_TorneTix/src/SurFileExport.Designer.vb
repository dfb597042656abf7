<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SurFileExport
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
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.TinFrm = New System.Windows.Forms.GroupBox()
        Me.TinLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TinBar = New System.Windows.Forms.ToolStrip()
        Me.TinSel = New System.Windows.Forms.ToolStripButton()
        Me.TinAll = New System.Windows.Forms.ToolStripButton()
        Me.TinNon = New System.Windows.Forms.ToolStripButton()
        Me.TinLb1 = New System.Windows.Forms.Label()
        Me.TinLb2 = New System.Windows.Forms.Label()
        Me.TinFmt = New System.Windows.Forms.ComboBox()
        Me.TinPan = New System.Windows.Forms.Panel()
        Me.TinLst = New System.Windows.Forms.ListBox()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.OptFrm = New System.Windows.Forms.GroupBox()
        Me.OptLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FolSel = New System.Windows.Forms.Button()
        Me.FolLbl = New System.Windows.Forms.Label()
        Me.FolNam = New System.Windows.Forms.TextBox()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.GrdFrm = New System.Windows.Forms.GroupBox()
        Me.GrdLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.GrdLb1 = New System.Windows.Forms.Label()
        Me.GrdLb2 = New System.Windows.Forms.Label()
        Me.GrdFmt = New System.Windows.Forms.ComboBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GrdLst = New System.Windows.Forms.ListBox()
        Me.GrdBar = New System.Windows.Forms.ToolStrip()
        Me.GrdSel = New System.Windows.Forms.ToolStripButton()
        Me.GrdAll = New System.Windows.Forms.ToolStripButton()
        Me.GrdNon = New System.Windows.Forms.ToolStripButton()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TinFrm.SuspendLayout()
        Me.TinLyo.SuspendLayout()
        Me.TinBar.SuspendLayout()
        Me.TinPan.SuspendLayout()
        Me.OptFrm.SuspendLayout()
        Me.OptLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.GrdFrm.SuspendLayout()
        Me.GrdLyo.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GrdBar.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Accept
        '
        Me.Accept.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.AutoSize = True
        Me.Accept.Location = New System.Drawing.Point(3, 1)
        Me.Accept.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(62, 27)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.AutoSize = True
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(71, 1)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(62, 27)
        Me.Cancel.Text = "Cancel"
        '
        'TinFrm
        '
        Me.TinFrm.AutoSize = True
        Me.TinFrm.Controls.Add(Me.TinLyo)
        Me.TinFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TinFrm.Location = New System.Drawing.Point(3, 3)
        Me.TinFrm.Name = "TinFrm"
        Me.TinFrm.Padding = New System.Windows.Forms.Padding(3, 3, 3, 6)
        Me.TinFrm.Size = New System.Drawing.Size(285, 227)
        Me.TinFrm.Text = "Tin Surfaces"
        '
        'TinLyo
        '
        Me.TinLyo.AutoSize = True
        Me.TinLyo.ColumnCount = 3
        Me.TinLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TinLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TinLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TinLyo.Controls.Add(Me.TinBar, 2, 0)
        Me.TinLyo.Controls.Add(Me.TinLb1, 0, 0)
        Me.TinLyo.Controls.Add(Me.TinLb2, 0, 1)
        Me.TinLyo.Controls.Add(Me.TinFmt, 1, 1)
        Me.TinLyo.Controls.Add(Me.TinPan, 1, 0)
        Me.TinLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TinLyo.Location = New System.Drawing.Point(3, 16)
        Me.TinLyo.Name = "TinLyo"
        Me.TinLyo.RowCount = 2
        Me.TinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TinLyo.Size = New System.Drawing.Size(279, 205)
        '
        'TinBar
        '
        Me.TinBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TinBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TinSel, Me.TinAll, Me.TinNon})
        Me.TinBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.TinBar.Location = New System.Drawing.Point(255, 0)
        Me.TinBar.Name = "TinBar"
        Me.TinBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TinBar.Size = New System.Drawing.Size(24, 71)
        '
        'TinSel
        '
        Me.TinSel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TinSel.Image = Global.TorneTix.My.Resources.Resources.RECTDASH_DK
        Me.TinSel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TinSel.Name = "TinSel"
        Me.TinSel.Size = New System.Drawing.Size(22, 20)
        Me.TinSel.Tag = "RECTDASH"
        Me.TinSel.Text = "Select in Drawing"
        '
        'TinAll
        '
        Me.TinAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TinAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.TinAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TinAll.Name = "TinAll"
        Me.TinAll.Size = New System.Drawing.Size(22, 20)
        Me.TinAll.Tag = "CHECK1"
        Me.TinAll.Text = "Select All"
        '
        'TinNon
        '
        Me.TinNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TinNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.TinNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TinNon.Name = "TinNon"
        Me.TinNon.Size = New System.Drawing.Size(22, 20)
        Me.TinNon.Tag = "CHECK0"
        Me.TinNon.Text = "Clear All"
        '
        'TinLb1
        '
        Me.TinLb1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TinLb1.AutoSize = True
        Me.TinLb1.Location = New System.Drawing.Point(3, 3)
        Me.TinLb1.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.TinLb1.Name = "TinLb1"
        Me.TinLb1.Size = New System.Drawing.Size(52, 13)
        Me.TinLb1.Text = "Surfaces:"
        Me.TinLb1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TinLb2
        '
        Me.TinLb2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TinLb2.AutoSize = True
        Me.TinLb2.Location = New System.Drawing.Point(13, 185)
        Me.TinLb2.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.TinLb2.Name = "TinLb2"
        Me.TinLb2.Size = New System.Drawing.Size(42, 13)
        Me.TinLb2.Text = "Format:"
        Me.TinLb2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TinFmt
        '
        Me.TinFmt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TinFmt.BackColor = System.Drawing.SystemColors.Window
        Me.TinFmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TinFmt.Location = New System.Drawing.Point(58, 181)
        Me.TinFmt.Name = "TinFmt"
        Me.TinFmt.Size = New System.Drawing.Size(194, 21)
        '
        'TinPan
        '
        Me.TinPan.BackColor = System.Drawing.Color.White
        Me.TinPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TinPan.Controls.Add(Me.TinLst)
        Me.TinPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TinPan.Location = New System.Drawing.Point(58, 3)
        Me.TinPan.Name = "TinPan"
        Me.TinPan.Size = New System.Drawing.Size(194, 172)
        '
        'TinLst
        '
        Me.TinLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TinLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TinLst.FormattingEnabled = True
        Me.TinLst.Location = New System.Drawing.Point(0, 0)
        Me.TinLst.Name = "TinLst"
        Me.TinLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.TinLst.Size = New System.Drawing.Size(190, 168)
        Me.TinLst.Sorted = True
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.AutoSize = True
        Me.ShoHlp.Location = New System.Drawing.Point(139, 1)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(62, 27)
        Me.ShoHlp.Text = "Help ..."
        '
        'OptFrm
        '
        Me.OptFrm.AutoSize = True
        Me.FrmLyo.SetColumnSpan(Me.OptFrm, 2)
        Me.OptFrm.Controls.Add(Me.OptLyo)
        Me.OptFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptFrm.Location = New System.Drawing.Point(3, 236)
        Me.OptFrm.Name = "OptFrm"
        Me.OptFrm.Size = New System.Drawing.Size(576, 45)
        Me.OptFrm.Text = "Options"
        '
        'OptLyo
        '
        Me.OptLyo.AutoSize = True
        Me.OptLyo.ColumnCount = 3
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.Controls.Add(Me.FolSel, 2, 0)
        Me.OptLyo.Controls.Add(Me.FolLbl, 0, 0)
        Me.OptLyo.Controls.Add(Me.FolNam, 1, 0)
        Me.OptLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptLyo.Location = New System.Drawing.Point(3, 16)
        Me.OptLyo.Name = "OptLyo"
        Me.OptLyo.RowCount = 1
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OptLyo.Size = New System.Drawing.Size(570, 26)
        '
        'FolSel
        '
        Me.FolSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolSel.AutoSize = True
        Me.FolSel.Location = New System.Drawing.Point(537, 1)
        Me.FolSel.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.FolSel.Name = "FolSel"
        Me.FolSel.Size = New System.Drawing.Size(30, 24)
        Me.FolSel.Text = "..."
        '
        'FolLbl
        '
        Me.FolLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.FolLbl.AutoSize = True
        Me.FolLbl.Location = New System.Drawing.Point(3, 8)
        Me.FolLbl.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.FolLbl.Name = "FolLbl"
        Me.FolLbl.Size = New System.Drawing.Size(39, 13)
        Me.FolLbl.Text = "Folder:"
        Me.FolLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FolNam
        '
        Me.FolNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolNam.Location = New System.Drawing.Point(45, 3)
        Me.FolNam.Name = "FolNam"
        Me.FolNam.Size = New System.Drawing.Size(486, 20)
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.Controls.Add(Me.GrdFrm, 1, 0)
        Me.FrmLyo.Controls.Add(Me.TinFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.OptFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(582, 320)
        '
        'GrdFrm
        '
        Me.GrdFrm.AutoSize = True
        Me.GrdFrm.Controls.Add(Me.GrdLyo)
        Me.GrdFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrdFrm.Location = New System.Drawing.Point(294, 3)
        Me.GrdFrm.Name = "GrdFrm"
        Me.GrdFrm.Padding = New System.Windows.Forms.Padding(3, 3, 3, 6)
        Me.GrdFrm.Size = New System.Drawing.Size(285, 227)
        Me.GrdFrm.Text = "Grid Surfaces"
        '
        'GrdLyo
        '
        Me.GrdLyo.AutoSize = True
        Me.GrdLyo.ColumnCount = 3
        Me.GrdLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.GrdLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.GrdLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.GrdLyo.Controls.Add(Me.GrdLb1, 0, 0)
        Me.GrdLyo.Controls.Add(Me.GrdLb2, 0, 1)
        Me.GrdLyo.Controls.Add(Me.GrdFmt, 1, 1)
        Me.GrdLyo.Controls.Add(Me.Panel1, 1, 0)
        Me.GrdLyo.Controls.Add(Me.GrdBar, 2, 0)
        Me.GrdLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrdLyo.Location = New System.Drawing.Point(3, 16)
        Me.GrdLyo.Name = "GrdLyo"
        Me.GrdLyo.RowCount = 2
        Me.GrdLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.GrdLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.GrdLyo.Size = New System.Drawing.Size(279, 205)
        '
        'GrdLb1
        '
        Me.GrdLb1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrdLb1.AutoSize = True
        Me.GrdLb1.Location = New System.Drawing.Point(3, 3)
        Me.GrdLb1.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.GrdLb1.Name = "GrdLb1"
        Me.GrdLb1.Size = New System.Drawing.Size(52, 13)
        Me.GrdLb1.Text = "Surfaces:"
        Me.GrdLb1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GrdLb2
        '
        Me.GrdLb2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.GrdLb2.AutoSize = True
        Me.GrdLb2.Location = New System.Drawing.Point(13, 185)
        Me.GrdLb2.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.GrdLb2.Name = "GrdLb2"
        Me.GrdLb2.Size = New System.Drawing.Size(42, 13)
        Me.GrdLb2.Text = "Format:"
        Me.GrdLb2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GrdFmt
        '
        Me.GrdFmt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrdFmt.BackColor = System.Drawing.SystemColors.Window
        Me.GrdFmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GrdFmt.Location = New System.Drawing.Point(58, 181)
        Me.GrdFmt.Name = "GrdFmt"
        Me.GrdFmt.Size = New System.Drawing.Size(186, 21)
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.GrdLst)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(58, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(186, 172)
        '
        'GrdLst
        '
        Me.GrdLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GrdLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrdLst.FormattingEnabled = True
        Me.GrdLst.Location = New System.Drawing.Point(0, 0)
        Me.GrdLst.Name = "GrdLst"
        Me.GrdLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.GrdLst.Size = New System.Drawing.Size(182, 168)
        Me.GrdLst.Sorted = True
        '
        'GrdBar
        '
        Me.GrdBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.GrdBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GrdSel, Me.GrdAll, Me.GrdNon})
        Me.GrdBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.GrdBar.Location = New System.Drawing.Point(247, 0)
        Me.GrdBar.Name = "GrdBar"
        Me.GrdBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.GrdBar.Size = New System.Drawing.Size(32, 90)
        '
        'GrdSel
        '
        Me.GrdSel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GrdSel.Image = Global.TorneTix.My.Resources.Resources.RECTDASH_DK
        Me.GrdSel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.GrdSel.Name = "GrdSel"
        Me.GrdSel.Size = New System.Drawing.Size(30, 20)
        Me.GrdSel.Tag = "RECTDASH"
        Me.GrdSel.Text = "Select in Drawing"
        '
        'GrdAll
        '
        Me.GrdAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GrdAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.GrdAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.GrdAll.Name = "GrdAll"
        Me.GrdAll.Size = New System.Drawing.Size(30, 20)
        Me.GrdAll.Tag = "CHECK1"
        Me.GrdAll.Text = "Select All"
        '
        'GrdNon
        '
        Me.GrdNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GrdNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.GrdNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.GrdNon.Name = "GrdNon"
        Me.GrdNon.Size = New System.Drawing.Size(30, 20)
        Me.GrdNon.Tag = "CHECK0"
        Me.GrdNon.Text = "Clear All"
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLyo.ColumnCount = 3
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(189, 287)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(204, 30)
        '
        'SurFileExport
        '
        Me.AcceptButton = Me.Accept
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(588, 326)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 260)
        Me.Name = "SurFileExport"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Surface File Export"
        Me.TinFrm.ResumeLayout(False)
        Me.TinFrm.PerformLayout()
        Me.TinLyo.ResumeLayout(False)
        Me.TinLyo.PerformLayout()
        Me.TinBar.ResumeLayout(False)
        Me.TinBar.PerformLayout()
        Me.TinPan.ResumeLayout(False)
        Me.OptFrm.ResumeLayout(False)
        Me.OptFrm.PerformLayout()
        Me.OptLyo.ResumeLayout(False)
        Me.OptLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.GrdFrm.ResumeLayout(False)
        Me.GrdFrm.PerformLayout()
        Me.GrdLyo.ResumeLayout(False)
        Me.GrdLyo.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.GrdBar.ResumeLayout(False)
        Me.GrdBar.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.BtnLyo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents TinFrm As System.Windows.Forms.GroupBox
    Public WithEvents TinFmt As System.Windows.Forms.ComboBox
    Public WithEvents TinLb1 As System.Windows.Forms.Label
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents OptFrm As System.Windows.Forms.GroupBox
    Friend WithEvents TinLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents TinLb2 As System.Windows.Forms.Label
    Friend WithEvents TinPan As System.Windows.Forms.Panel
    Friend WithEvents TinLst As System.Windows.Forms.ListBox
    Public WithEvents GrdFrm As System.Windows.Forms.GroupBox
    Friend WithEvents GrdLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents GrdLb1 As System.Windows.Forms.Label
    Public WithEvents GrdLb2 As System.Windows.Forms.Label
    Public WithEvents GrdFmt As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GrdLst As System.Windows.Forms.ListBox
    Friend WithEvents OptLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents FolLbl As System.Windows.Forms.Label
    Friend WithEvents FolNam As System.Windows.Forms.TextBox
    Public WithEvents FolSel As System.Windows.Forms.Button
    Friend WithEvents GrdBar As System.Windows.Forms.ToolStrip
    Friend WithEvents GrdSel As System.Windows.Forms.ToolStripButton
    Friend WithEvents GrdAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents GrdNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents TinBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TinSel As System.Windows.Forms.ToolStripButton
    Friend WithEvents TinAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents TinNon As System.Windows.Forms.ToolStripButton
End Class
