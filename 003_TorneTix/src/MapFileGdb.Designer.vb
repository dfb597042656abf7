<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MapFileGdb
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
    Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MapFileGdb))
    Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Me.ImpLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.ImpGrd = New System.Windows.Forms.DataGridView()
    Me.TblPrc = New System.Windows.Forms.DataGridViewCheckBoxColumn()
    Me.LayNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.LayTyp = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.EpsCod = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.CrdSys = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.ImpBar = New System.Windows.Forms.ToolStrip()
    Me.ImpAll = New System.Windows.Forms.ToolStripButton()
    Me.ImpNon = New System.Windows.Forms.ToolStripButton()
    Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
    Me.ImpExt = New System.Windows.Forms.ToolStripButton()
    Me.ImpZom = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
    Me.ImpSys = New System.Windows.Forms.ToolStripButton()
    Me.Accept = New System.Windows.Forms.Button()
    Me.Cancel = New System.Windows.Forms.Button()
    Me.ShoHlp = New System.Windows.Forms.Button()
    Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.FilPan = New System.Windows.Forms.TableLayoutPanel()
    Me.FilLbl = New System.Windows.Forms.Label()
    Me.FilSel = New System.Windows.Forms.Button()
    Me.FilFol = New System.Windows.Forms.TextBox()
    Me.TabCon = New System.Windows.Forms.TabControl()
    Me.ImpPag = New System.Windows.Forms.TabPage()
    Me.ExpPag = New System.Windows.Forms.TabPage()
    Me.ExpLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.ExpGrd = New System.Windows.Forms.DataGridView()
    Me.DataGridViewCheckBoxColumn1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
    Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Count = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.ExpBar = New System.Windows.Forms.ToolStrip()
    Me.ExpAll = New System.Windows.Forms.ToolStripButton()
    Me.ExpNon = New System.Windows.Forms.ToolStripButton()
    Me.ExpPan = New System.Windows.Forms.Panel()
    Me.ObjLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.ExpSel = New System.Windows.Forms.Button()
    Me.ExpRes = New System.Windows.Forms.Label()
    Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.ImpLyo.SuspendLayout()
    Me.ImpBar.SuspendLayout()
    Me.FrmLyo.SuspendLayout()
    Me.FilPan.SuspendLayout()
    Me.TabCon.SuspendLayout()
    Me.ImpPag.SuspendLayout()
    Me.ExpPag.SuspendLayout()
    Me.ExpLyo.SuspendLayout()
    Me.ExpBar.SuspendLayout()
    Me.ExpPan.SuspendLayout()
    Me.ObjLyo.SuspendLayout()
    Me.BtnLyo.SuspendLayout()
    Me.SuspendLayout()
    '
    'ImpLyo
    '
    Me.ImpLyo.ColumnCount = 2
    Me.ImpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ImpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.ImpLyo.Controls.Add(Me.ImpGrd, 0, 0)
    Me.ImpLyo.Controls.Add(Me.ImpBar, 1, 0)
    Me.ImpLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ImpLyo.Location = New System.Drawing.Point(3, 3)
    Me.ImpLyo.Name = "ImpLyo"
    Me.ImpLyo.RowCount = 1
    Me.ImpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ImpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.ImpLyo.Size = New System.Drawing.Size(386, 397)
    '
    'ImpGrd
    '
    Me.ImpGrd.AllowUserToAddRows = False
    Me.ImpGrd.AllowUserToResizeRows = False
    Me.ImpGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.ImpGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
    Me.ImpGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.ImpGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TblPrc, Me.LayNam, Me.LayTyp, Me.EpsCod, Me.CrdSys})
    DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
    DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
    DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
    Me.ImpGrd.DefaultCellStyle = DataGridViewCellStyle2
    Me.ImpGrd.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ImpGrd.Location = New System.Drawing.Point(3, 3)
    Me.ImpGrd.Name = "ImpGrd"
    Me.ImpGrd.RowHeadersWidth = 25
    Me.ImpGrd.RowTemplate.Height = 21
    Me.ImpGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    Me.ImpGrd.Size = New System.Drawing.Size(357, 391)
    '
    'TblPrc
    '
    Me.TblPrc.HeaderText = "*"
    Me.TblPrc.Name = "TblPrc"
    Me.TblPrc.Width = 24
    '
    'LayNam
    '
    Me.LayNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.LayNam.HeaderText = "Layer"
    Me.LayNam.Name = "LayNam"
    Me.LayNam.Width = 58
    '
    'LayTyp
    '
    Me.LayTyp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.LayTyp.HeaderText = "Type"
    Me.LayTyp.Name = "LayTyp"
    Me.LayTyp.ReadOnly = True
    Me.LayTyp.Width = 56
    '
    'EpsCod
    '
    Me.EpsCod.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.EpsCod.HeaderText = "EPSG"
    Me.EpsCod.Name = "EpsCod"
    Me.EpsCod.Width = 61
    '
    'CrdSys
    '
    Me.CrdSys.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    Me.CrdSys.HeaderText = "CrdSys"
    Me.CrdSys.Name = "CrdSys"
    '
    'ImpBar
    '
    Me.ImpBar.Dock = System.Windows.Forms.DockStyle.None
    Me.ImpBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.ImpBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImpAll, Me.ImpNon, Me.SepOne, Me.ImpExt, Me.ImpZom, Me.ToolStripSeparator1, Me.ImpSys})
    Me.ImpBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
    Me.ImpBar.Location = New System.Drawing.Point(363, 0)
    Me.ImpBar.Name = "ImpBar"
    Me.ImpBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
    Me.ImpBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
    Me.ImpBar.Size = New System.Drawing.Size(23, 132)
    '
    'ImpAll
    '
    Me.ImpAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.ImpAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
    Me.ImpAll.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.ImpAll.Name = "ImpAll"
    Me.ImpAll.Size = New System.Drawing.Size(22, 20)
    Me.ImpAll.Tag = "CHECK1"
    Me.ImpAll.Text = "Select All"
    '
    'ImpNon
    '
    Me.ImpNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.ImpNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
    Me.ImpNon.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.ImpNon.Name = "ImpNon"
    Me.ImpNon.Size = New System.Drawing.Size(22, 20)
    Me.ImpNon.Tag = "CHECK0"
    Me.ImpNon.Text = "Clear All"
    '
    'SepOne
    '
    Me.SepOne.Name = "SepOne"
    Me.SepOne.Size = New System.Drawing.Size(22, 6)
    '
    'ImpExt
    '
    Me.ImpExt.CheckOnClick = True
    Me.ImpExt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.ImpExt.Image = Global.TorneTix.My.Resources.Resources.INFO_DK
    Me.ImpExt.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.ImpExt.Name = "ImpExt"
    Me.ImpExt.Size = New System.Drawing.Size(22, 20)
    Me.ImpExt.Tag = "INFO"
    Me.ImpExt.Text = "Add Available Data"
    '
    'ImpZom
    '
    Me.ImpZom.CheckOnClick = True
    Me.ImpZom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.ImpZom.Image = Global.TorneTix.My.Resources.Resources.ZOOMRES_DK
    Me.ImpZom.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.ImpZom.Name = "ImpZom"
    Me.ImpZom.Size = New System.Drawing.Size(22, 20)
    Me.ImpZom.Tag = "ZOOMRES"
    Me.ImpZom.Text = "Zoom Results"
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    Me.ToolStripSeparator1.Size = New System.Drawing.Size(22, 6)
    '
    'ImpSys
    '
    Me.ImpSys.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.ImpSys.Image = Global.TorneTix.My.Resources.Resources.FORM_DK
    Me.ImpSys.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.ImpSys.Name = "ImpSys"
    Me.ImpSys.Size = New System.Drawing.Size(22, 20)
    Me.ImpSys.Tag = "FORM"
    Me.ImpSys.Text = "Set Coordinate System"
    '
    'Accept
    '
    Me.Accept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Accept.Location = New System.Drawing.Point(3, 3)
    Me.Accept.Name = "Accept"
    Me.Accept.Size = New System.Drawing.Size(95, 28)
    Me.Accept.Text = "OK"
    '
    'Cancel
    '
    Me.Cancel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Cancel.Location = New System.Drawing.Point(104, 3)
    Me.Cancel.Name = "Cancel"
    Me.Cancel.Size = New System.Drawing.Size(95, 28)
    Me.Cancel.Text = "Cancel"
    '
    'ShoHlp
    '
    Me.ShoHlp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ShoHlp.Location = New System.Drawing.Point(205, 3)
    Me.ShoHlp.Name = "ShoHlp"
    Me.ShoHlp.Size = New System.Drawing.Size(95, 28)
    Me.ShoHlp.Text = "Help ..."
    '
    'FrmLyo
    '
    Me.FrmLyo.ColumnCount = 1
    Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FrmLyo.Controls.Add(Me.FilPan, 0, 0)
    Me.FrmLyo.Controls.Add(Me.TabCon, 0, 1)
    Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
    Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
    Me.FrmLyo.Margin = New System.Windows.Forms.Padding(0)
    Me.FrmLyo.Name = "FrmLyo"
    Me.FrmLyo.RowCount = 3
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.FrmLyo.Size = New System.Drawing.Size(406, 510)
    '
    'FilPan
    '
    Me.FilPan.AutoSize = True
    Me.FilPan.ColumnCount = 3
    Me.FilPan.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.FilPan.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FilPan.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.FilPan.Controls.Add(Me.FilLbl, 0, 0)
    Me.FilPan.Controls.Add(Me.FilSel, 2, 0)
    Me.FilPan.Controls.Add(Me.FilFol, 1, 0)
    Me.FilPan.Dock = System.Windows.Forms.DockStyle.Fill
    Me.FilPan.Location = New System.Drawing.Point(3, 3)
    Me.FilPan.Name = "FilPan"
    Me.FilPan.RowCount = 1
    Me.FilPan.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FilPan.Size = New System.Drawing.Size(400, 26)
    '
    'FilLbl
    '
    Me.FilLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.FilLbl.AutoSize = True
    Me.FilLbl.Location = New System.Drawing.Point(3, 6)
    Me.FilLbl.Name = "FilLbl"
    Me.FilLbl.Size = New System.Drawing.Size(32, 13)
    Me.FilLbl.Text = "Path:"
    '
    'FilSel
    '
    Me.FilSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.FilSel.AutoSize = True
    Me.FilSel.Location = New System.Drawing.Point(331, 1)
    Me.FilSel.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
    Me.FilSel.Name = "FilSel"
    Me.FilSel.Size = New System.Drawing.Size(66, 23)
    Me.FilSel.Text = "Select ..."
    '
    'FilFol
    '
    Me.FilFol.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.FilFol.Location = New System.Drawing.Point(41, 3)
    Me.FilFol.Name = "FilFol"
    Me.FilFol.ReadOnly = True
    Me.FilFol.Size = New System.Drawing.Size(284, 20)
    '
    'TabCon
    '
    Me.TabCon.Appearance = System.Windows.Forms.TabAppearance.Buttons
    Me.TabCon.Controls.Add(Me.ImpPag)
    Me.TabCon.Controls.Add(Me.ExpPag)
    Me.TabCon.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TabCon.Location = New System.Drawing.Point(3, 35)
    Me.TabCon.Multiline = True
    Me.TabCon.Name = "TabCon"
    Me.TabCon.SelectedIndex = 0
    Me.TabCon.Size = New System.Drawing.Size(400, 432)
    '
    'ImpPag
    '
    Me.ImpPag.Controls.Add(Me.ImpLyo)
    Me.ImpPag.Location = New System.Drawing.Point(4, 25)
    Me.ImpPag.Name = "ImpPag"
    Me.ImpPag.Padding = New System.Windows.Forms.Padding(3)
    Me.ImpPag.Size = New System.Drawing.Size(392, 403)
    Me.ImpPag.Text = "Import"
    '
    'ExpPag
    '
    Me.ExpPag.Controls.Add(Me.ExpLyo)
    Me.ExpPag.Location = New System.Drawing.Point(4, 25)
    Me.ExpPag.Name = "ExpPag"
    Me.ExpPag.Padding = New System.Windows.Forms.Padding(3)
    Me.ExpPag.Size = New System.Drawing.Size(392, 403)
    Me.ExpPag.Text = "Export"
    '
    'ExpLyo
    '
    Me.ExpLyo.ColumnCount = 2
    Me.ExpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.ExpLyo.Controls.Add(Me.ExpGrd, 0, 1)
    Me.ExpLyo.Controls.Add(Me.ExpBar, 1, 1)
    Me.ExpLyo.Controls.Add(Me.ExpPan, 0, 0)
    Me.ExpLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ExpLyo.Location = New System.Drawing.Point(3, 3)
    Me.ExpLyo.Name = "ExpLyo"
    Me.ExpLyo.RowCount = 2
    Me.ExpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33.0!))
    Me.ExpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ExpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.ExpLyo.Size = New System.Drawing.Size(386, 397)
    '
    'ExpGrd
    '
    Me.ExpGrd.AllowUserToAddRows = False
    Me.ExpGrd.AllowUserToResizeRows = False
    Me.ExpGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.ExpGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
    Me.ExpGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.ExpGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewCheckBoxColumn1, Me.DataGridViewTextBoxColumn1, Me.Count, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4})
    DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
    DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
    DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
    Me.ExpGrd.DefaultCellStyle = DataGridViewCellStyle4
    Me.ExpGrd.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ExpGrd.Location = New System.Drawing.Point(3, 36)
    Me.ExpGrd.Name = "ExpGrd"
    Me.ExpGrd.RowHeadersWidth = 25
    Me.ExpGrd.RowTemplate.Height = 21
    Me.ExpGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    Me.ExpGrd.Size = New System.Drawing.Size(349, 358)
    '
    'DataGridViewCheckBoxColumn1
    '
    Me.DataGridViewCheckBoxColumn1.HeaderText = "*"
    Me.DataGridViewCheckBoxColumn1.Name = "DataGridViewCheckBoxColumn1"
    Me.DataGridViewCheckBoxColumn1.Width = 24
    '
    'DataGridViewTextBoxColumn1
    '
    Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.DataGridViewTextBoxColumn1.HeaderText = "Layer"
    Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
    Me.DataGridViewTextBoxColumn1.Width = 58
    '
    'Count
    '
    Me.Count.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    Me.Count.DefaultCellStyle = DataGridViewCellStyle5
    Me.Count.HeaderText = "Count"
    Me.Count.Name = "Count"
    Me.Count.ReadOnly = True
    Me.Count.Width = 60
    '
    'DataGridViewTextBoxColumn2
    '
    Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.DataGridViewTextBoxColumn2.HeaderText = "Type"
    Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
    Me.DataGridViewTextBoxColumn2.ReadOnly = True
    Me.DataGridViewTextBoxColumn2.Width = 56
    '
    'DataGridViewTextBoxColumn3
    '
    Me.DataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    Me.DataGridViewTextBoxColumn3.HeaderText = "EPSG"
    Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
    Me.DataGridViewTextBoxColumn3.Width = 61
    '
    'DataGridViewTextBoxColumn4
    '
    Me.DataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    Me.DataGridViewTextBoxColumn4.HeaderText = "CrdSys"
    Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
    '
    'ExpBar
    '
    Me.ExpBar.Dock = System.Windows.Forms.DockStyle.None
    Me.ExpBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.ExpBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExpAll, Me.ExpNon})
    Me.ExpBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
    Me.ExpBar.Location = New System.Drawing.Point(355, 33)
    Me.ExpBar.Name = "ExpBar"
    Me.ExpBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
    Me.ExpBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
    Me.ExpBar.Size = New System.Drawing.Size(31, 70)
    '
    'ExpAll
    '
    Me.ExpAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.ExpAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
    Me.ExpAll.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.ExpAll.Name = "ExpAll"
    Me.ExpAll.Size = New System.Drawing.Size(30, 20)
    Me.ExpAll.Tag = "CHECK1"
    Me.ExpAll.Text = "Select All"
    '
    'ExpNon
    '
    Me.ExpNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.ExpNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
    Me.ExpNon.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.ExpNon.Name = "ExpNon"
    Me.ExpNon.Size = New System.Drawing.Size(30, 20)
    Me.ExpNon.Tag = "CHECK0"
    Me.ExpNon.Text = "Clear All"
    '
    'ExpPan
    '
    Me.ExpLyo.SetColumnSpan(Me.ExpPan, 2)
    Me.ExpPan.Controls.Add(Me.ObjLyo)
    Me.ExpPan.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ExpPan.Location = New System.Drawing.Point(3, 3)
    Me.ExpPan.Name = "ExpPan"
    Me.ExpPan.Size = New System.Drawing.Size(380, 27)
    '
    'ObjLyo
    '
    Me.ObjLyo.AutoSize = True
    Me.ObjLyo.ColumnCount = 2
    Me.ObjLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.ObjLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ObjLyo.Controls.Add(Me.ExpSel, 0, 0)
    Me.ObjLyo.Controls.Add(Me.ExpRes, 1, 0)
    Me.ObjLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ObjLyo.Location = New System.Drawing.Point(0, 0)
    Me.ObjLyo.Name = "ObjLyo"
    Me.ObjLyo.RowCount = 1
    Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ObjLyo.Size = New System.Drawing.Size(380, 27)
    '
    'ExpSel
    '
    Me.ExpSel.AutoSize = True
    Me.ExpSel.Location = New System.Drawing.Point(3, 1)
    Me.ExpSel.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
    Me.ExpSel.Name = "ExpSel"
    Me.ExpSel.Size = New System.Drawing.Size(60, 23)
    Me.ExpSel.Text = "< Select"
    '
    'ExpRes
    '
    Me.ExpRes.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.ExpRes.AutoSize = True
    Me.ExpRes.Location = New System.Drawing.Point(69, 7)
    Me.ExpRes.Name = "ExpRes"
    Me.ExpRes.Size = New System.Drawing.Size(103, 13)
    Me.ExpRes.Text = "(0) Objects Selected"
    '
    'BtnLyo
    '
    Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
    Me.BtnLyo.ColumnCount = 3
    Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
    Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
    Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
    Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
    Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
    Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
    Me.BtnLyo.Location = New System.Drawing.Point(51, 473)
    Me.BtnLyo.Name = "BtnLyo"
    Me.BtnLyo.RowCount = 1
    Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.BtnLyo.Size = New System.Drawing.Size(303, 34)
    '
    'MapFileGdb
    '
    Me.AcceptButton = Me.Accept
    Me.CancelButton = Me.Cancel
    Me.ClientSize = New System.Drawing.Size(412, 516)
    Me.Controls.Add(Me.FrmLyo)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.MinimumSize = New System.Drawing.Size(300, 300)
    Me.Name = "MapFileGdb"
    Me.Padding = New System.Windows.Forms.Padding(3)
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "FileGDB Import/Export"
    Me.ImpLyo.ResumeLayout(False)
    Me.ImpLyo.PerformLayout()
    Me.ImpBar.ResumeLayout(False)
    Me.ImpBar.PerformLayout()
    Me.FrmLyo.ResumeLayout(False)
    Me.FrmLyo.PerformLayout()
    Me.FilPan.ResumeLayout(False)
    Me.FilPan.PerformLayout()
    Me.TabCon.ResumeLayout(False)
    Me.ImpPag.ResumeLayout(False)
    Me.ExpPag.ResumeLayout(False)
    Me.ExpLyo.ResumeLayout(False)
    Me.ExpLyo.PerformLayout()
    Me.ExpBar.ResumeLayout(False)
    Me.ExpBar.PerformLayout()
    Me.ExpPan.ResumeLayout(False)
    Me.ExpPan.PerformLayout()
    Me.ObjLyo.ResumeLayout(False)
    Me.ObjLyo.PerformLayout()
    Me.BtnLyo.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Public WithEvents Accept As System.Windows.Forms.Button
  Public WithEvents Cancel As System.Windows.Forms.Button
  Public WithEvents ShoHlp As System.Windows.Forms.Button
  Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents ImpGrd As System.Windows.Forms.DataGridView
  Friend WithEvents ImpLyo As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents ImpBar As System.Windows.Forms.ToolStrip
  Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents ImpExt As System.Windows.Forms.ToolStripButton
  Friend WithEvents ImpZom As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents ImpSys As System.Windows.Forms.ToolStripButton
  Friend WithEvents ImpNon As System.Windows.Forms.ToolStripButton
  Friend WithEvents TabCon As System.Windows.Forms.TabControl
  Friend WithEvents ImpPag As System.Windows.Forms.TabPage
  Friend WithEvents ExpPag As System.Windows.Forms.TabPage
  Friend WithEvents ImpAll As System.Windows.Forms.ToolStripButton
  Friend WithEvents ExpLyo As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents ExpGrd As System.Windows.Forms.DataGridView
  Friend WithEvents ExpBar As System.Windows.Forms.ToolStrip
  Friend WithEvents ExpAll As System.Windows.Forms.ToolStripButton
  Friend WithEvents ExpNon As System.Windows.Forms.ToolStripButton
  Friend WithEvents FilPan As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents FilLbl As System.Windows.Forms.Label
  Friend WithEvents FilSel As System.Windows.Forms.Button
  Friend WithEvents FilFol As System.Windows.Forms.TextBox
  Friend WithEvents ExpPan As System.Windows.Forms.Panel
  Friend WithEvents ObjLyo As System.Windows.Forms.TableLayoutPanel
  Public WithEvents ExpSel As System.Windows.Forms.Button
  Public WithEvents ExpRes As System.Windows.Forms.Label
  Friend WithEvents TblPrc As System.Windows.Forms.DataGridViewCheckBoxColumn
  Friend WithEvents LayNam As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents LayTyp As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents EpsCod As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents CrdSys As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents DataGridViewCheckBoxColumn1 As System.Windows.Forms.DataGridViewCheckBoxColumn
  Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Count As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
