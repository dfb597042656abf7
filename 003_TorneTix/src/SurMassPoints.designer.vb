Partial Class SurMassPoints
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SurMassPoints))
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SrcFrm = New System.Windows.Forms.GroupBox()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.FilNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PthNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CrdSys = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TotPts = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TopBar = New System.Windows.Forms.ToolStrip()
        Me.TbrNew = New System.Windows.Forms.ToolStripButton()
        Me.TbrOpn = New System.Windows.Forms.ToolStripButton()
        Me.TbrHlp = New System.Windows.Forms.ToolStripButton()
        Me.TopOne = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrSys = New System.Windows.Forms.ToolStripButton()
        Me.TopTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrBro = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.IntApp = New System.Windows.Forms.CheckBox()
        Me.IntLb2 = New System.Windows.Forms.Label()
        Me.IntVal = New System.Windows.Forms.NumericUpDown()
        Me.TolLbl = New System.Windows.Forms.Label()
        Me.IntTol = New System.Windows.Forms.NumericUpDown()
        Me.FacApp = New System.Windows.Forms.CheckBox()
        Me.AppLbl = New System.Windows.Forms.Label()
        Me.FacOpt = New System.Windows.Forms.ComboBox()
        Me.ValLbl = New System.Windows.Forms.Label()
        Me.FacVal = New System.Windows.Forms.NumericUpDown()
        Me.ElvApp = New System.Windows.Forms.CheckBox()
        Me.MinLbl = New System.Windows.Forms.Label()
        Me.ElvMin = New System.Windows.Forms.NumericUpDown()
        Me.MaxLbl = New System.Windows.Forms.Label()
        Me.ElvMax = New System.Windows.Forms.NumericUpDown()
        Me.BndApp = New System.Windows.Forms.CheckBox()
        Me.BndLbl = New System.Windows.Forms.Label()
        Me.BndSel = New System.Windows.Forms.Button()
        Me.IntLb1 = New System.Windows.Forms.Label()
        Me.BndSeg = New System.Windows.Forms.NumericUpDown()
        Me.DisApp = New System.Windows.Forms.CheckBox()
        Me.DisLb1 = New System.Windows.Forms.Label()
        Me.DisTol = New System.Windows.Forms.NumericUpDown()
        Me.DisLb2 = New System.Windows.Forms.Label()
        Me.DisRel = New System.Windows.Forms.ComboBox()
        Me.DisMod = New System.Windows.Forms.ComboBox()
        Me.StaFrm = New System.Windows.Forms.GroupBox()
        Me.StaLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrcTog = New System.Windows.Forms.Button()
        Me.CurLbl = New System.Windows.Forms.Label()
        Me.OvrPro = New System.Windows.Forms.ProgressBar()
        Me.OvrLbl = New System.Windows.Forms.Label()
        Me.CurPro = New System.Windows.Forms.ProgressBar()
        Me.OutPro = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.OutFrm = New System.Windows.Forms.GroupBox()
        Me.OutLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PntLay = New System.Windows.Forms.TextBox()
        Me.OutPts = New System.Windows.Forms.RadioButton()
        Me.OutFil = New System.Windows.Forms.RadioButton()
        Me.ExtFil = New System.Windows.Forms.TextBox()
        Me.ExtSel = New System.Windows.Forms.Button()
        Me.OutTin = New System.Windows.Forms.RadioButton()
        Me.TinNam = New System.Windows.Forms.TextBox()
        Me.OutGrd = New System.Windows.Forms.RadioButton()
        Me.GrdNam = New System.Windows.Forms.TextBox()
        Me.TinBrk = New System.Windows.Forms.Button()
        Me.GrdSiz = New System.Windows.Forms.NumericUpDown()
        Me.RgtLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ClaGrd = New System.Windows.Forms.DataGridView()
        Me.ColUse = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColCla = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColLay = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClaBar = New System.Windows.Forms.ToolStrip()
        Me.ClaAll = New System.Windows.Forms.ToolStripButton()
        Me.ClaNon = New System.Windows.Forms.ToolStripButton()
        Me.ClaInv = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ClaRes = New System.Windows.Forms.ToolStripButton()
        Me.TooTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.StaStr = New System.Windows.Forms.StatusStrip()
        Me.StaLab = New System.Windows.Forms.ToolStripStatusLabel()
        Me.FrmLyo.SuspendLayout()
        Me.SrcFrm.SuspendLayout()
        Me.TopBar.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.StaFrm.SuspendLayout()
        Me.StaLyo.SuspendLayout()
        Me.OutFrm.SuspendLayout()
        Me.OutLyo.SuspendLayout()
        Me.RgtLyo.SuspendLayout()
        Me.ClaBar.SuspendLayout()
        Me.StaStr.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.SrcFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.StaFrm, 0, 3)
        Me.FrmLyo.Controls.Add(Me.OutFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.RgtLyo, 1, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(678, 496)
        '
        'SrcFrm
        '
        Me.SrcFrm.AutoSize = True
        Me.FrmLyo.SetColumnSpan(Me.SrcFrm, 2)
        Me.SrcFrm.Controls.Add(Me.PrcGrd)
        Me.SrcFrm.Controls.Add(Me.TopBar)
        Me.SrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcFrm.Location = New System.Drawing.Point(3, 3)
        Me.SrcFrm.Name = "SrcFrm"
        Me.SrcFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.SrcFrm.Size = New System.Drawing.Size(672, 178)
        Me.SrcFrm.Text = "Source Files"
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.AllowUserToResizeRows = False
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FilNam, Me.PthNam, Me.CrdSys, Me.TotPts})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.PrcGrd.Location = New System.Drawing.Point(6, 41)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersWidth = 25
        Me.PrcGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrcGrd.Size = New System.Drawing.Size(660, 131)
        '
        'FilNam
        '
        Me.FilNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.FilNam.HeaderText = "File"
        Me.FilNam.Name = "FilNam"
        Me.FilNam.Width = 48
        '
        'PthNam
        '
        Me.PthNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PthNam.HeaderText = "Path"
        Me.PthNam.Name = "PthNam"
        '
        'CrdSys
        '
        Me.CrdSys.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CrdSys.DefaultCellStyle = DataGridViewCellStyle3
        Me.CrdSys.HeaderText = "CrdSys"
        Me.CrdSys.Name = "CrdSys"
        Me.CrdSys.Width = 65
        '
        'TotPts
        '
        Me.TotPts.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.TotPts.DefaultCellStyle = DataGridViewCellStyle4
        Me.TotPts.HeaderText = "Points"
        Me.TotPts.Name = "TotPts"
        Me.TotPts.ReadOnly = True
        Me.TotPts.Width = 61
        '
        'TopBar
        '
        Me.TopBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TopBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrNew, Me.TbrOpn, Me.TbrHlp, Me.TopOne, Me.TbrSys, Me.TopTwo, Me.TbrCpy, Me.TbrBro, Me.TbrExl, Me.TbrWrd})
        Me.TopBar.Location = New System.Drawing.Point(6, 16)
        Me.TopBar.Name = "TopBar"
        Me.TopBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TopBar.Size = New System.Drawing.Size(660, 25)
        '
        'TbrNew
        '
        Me.TbrNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrNew.Image = Global.TorneTix.My.Resources.Resources.NEW_DK
        Me.TbrNew.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrNew.Name = "TbrNew"
        Me.TbrNew.Size = New System.Drawing.Size(23, 22)
        Me.TbrNew.Tag = "NEW"
        Me.TbrNew.Text = "Clear List"
        '
        'TbrOpn
        '
        Me.TbrOpn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrOpn.Image = Global.TorneTix.My.Resources.Resources.ADD_DK
        Me.TbrOpn.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrOpn.Name = "TbrOpn"
        Me.TbrOpn.Size = New System.Drawing.Size(23, 22)
        Me.TbrOpn.Tag = "ADD"
        Me.TbrOpn.Text = "Add Files"
        '
        'TbrHlp
        '
        Me.TbrHlp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TbrHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrHlp.Image = Global.TorneTix.My.Resources.Resources.HELP_DK
        Me.TbrHlp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrHlp.Name = "TbrHlp"
        Me.TbrHlp.Size = New System.Drawing.Size(23, 22)
        Me.TbrHlp.Tag = "HELP"
        Me.TbrHlp.Text = "Help"
        '
        'TopOne
        '
        Me.TopOne.Name = "TopOne"
        Me.TopOne.Size = New System.Drawing.Size(6, 25)
        '
        'TbrSys
        '
        Me.TbrSys.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSys.Image = Global.TorneTix.My.Resources.Resources.FORM_DK
        Me.TbrSys.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrSys.Name = "TbrSys"
        Me.TbrSys.Size = New System.Drawing.Size(23, 22)
        Me.TbrSys.Tag = "FORM"
        Me.TbrSys.Text = "Set Coordinate System"
        '
        'TopTwo
        '
        Me.TopTwo.Name = "TopTwo"
        Me.TopTwo.Size = New System.Drawing.Size(6, 25)
        '
        'TbrCpy
        '
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = Global.TorneTix.My.Resources.Resources.COPY_DK
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(23, 22)
        Me.TbrCpy.Tag = "COPY"
        Me.TbrCpy.Text = "Copy"
        '
        'TbrBro
        '
        Me.TbrBro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrBro.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.TbrBro.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrBro.Name = "TbrBro"
        Me.TbrBro.Size = New System.Drawing.Size(23, 22)
        Me.TbrBro.Tag = "PRINT"
        Me.TbrBro.Text = "Display in Browser"
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = Global.TorneTix.My.Resources.Resources.EXCEL_DK
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(23, 22)
        Me.TbrExl.Tag = "EXCEL"
        Me.TbrExl.Text = "Export to Excel"
        '
        'TbrWrd
        '
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = Global.TorneTix.My.Resources.Resources.WORD_DK
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(23, 22)
        Me.TbrWrd.Tag = "WORD"
        Me.TbrWrd.Text = "Send to Word"
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = True
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Location = New System.Drawing.Point(3, 186)
        Me.PrmFrm.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Size = New System.Drawing.Size(387, 124)
        Me.PrmFrm.Text = "Filters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.ColumnCount = 6
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.Controls.Add(Me.IntApp, 0, 4)
        Me.PrmLyo.Controls.Add(Me.IntLb2, 1, 4)
        Me.PrmLyo.Controls.Add(Me.IntVal, 2, 4)
        Me.PrmLyo.Controls.Add(Me.TolLbl, 3, 4)
        Me.PrmLyo.Controls.Add(Me.IntTol, 4, 4)
        Me.PrmLyo.Controls.Add(Me.FacApp, 0, 3)
        Me.PrmLyo.Controls.Add(Me.AppLbl, 1, 3)
        Me.PrmLyo.Controls.Add(Me.FacOpt, 2, 3)
        Me.PrmLyo.Controls.Add(Me.ValLbl, 3, 3)
        Me.PrmLyo.Controls.Add(Me.FacVal, 4, 3)
        Me.PrmLyo.Controls.Add(Me.ElvApp, 0, 2)
        Me.PrmLyo.Controls.Add(Me.MinLbl, 1, 2)
        Me.PrmLyo.Controls.Add(Me.ElvMin, 2, 2)
        Me.PrmLyo.Controls.Add(Me.MaxLbl, 3, 2)
        Me.PrmLyo.Controls.Add(Me.ElvMax, 4, 2)
        Me.PrmLyo.Controls.Add(Me.BndApp, 0, 0)
        Me.PrmLyo.Controls.Add(Me.BndLbl, 1, 0)
        Me.PrmLyo.Controls.Add(Me.BndSel, 2, 0)
        Me.PrmLyo.Controls.Add(Me.IntLb1, 3, 0)
        Me.PrmLyo.Controls.Add(Me.BndSeg, 4, 0)
        Me.PrmLyo.Controls.Add(Me.DisApp, 0, 1)
        Me.PrmLyo.Controls.Add(Me.DisLb1, 1, 1)
        Me.PrmLyo.Controls.Add(Me.DisTol, 2, 1)
        Me.PrmLyo.Controls.Add(Me.DisLb2, 3, 1)
        Me.PrmLyo.Controls.Add(Me.DisRel, 4, 1)
        Me.PrmLyo.Controls.Add(Me.DisMod, 5, 1)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 5
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.Size = New System.Drawing.Size(381, 105)
        '
        'IntApp
        '
        Me.IntApp.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.IntApp.AutoSize = True
        Me.IntApp.Location = New System.Drawing.Point(3, 86)
        Me.IntApp.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.IntApp.Name = "IntApp"
        Me.IntApp.Size = New System.Drawing.Size(76, 17)
        Me.IntApp.Text = "Throw Out"
        '
        'IntLb2
        '
        Me.IntLb2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.IntLb2.AutoSize = True
        Me.IntLb2.Location = New System.Drawing.Point(95, 88)
        Me.IntLb2.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.IntLb2.Name = "IntLb2"
        Me.IntLb2.Size = New System.Drawing.Size(45, 13)
        Me.IntLb2.Text = "Interval:"
        Me.IntLb2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IntVal
        '
        Me.IntVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.IntVal.AutoSize = True
        Me.IntVal.DecimalPlaces = 3
        Me.IntVal.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.IntVal.Location = New System.Drawing.Point(140, 85)
        Me.IntVal.Margin = New System.Windows.Forms.Padding(0)
        Me.IntVal.Name = "IntVal"
        Me.IntVal.Size = New System.Drawing.Size(74, 20)
        Me.IntVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TolLbl
        '
        Me.TolLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TolLbl.AutoSize = True
        Me.TolLbl.Location = New System.Drawing.Point(217, 88)
        Me.TolLbl.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.TolLbl.Name = "TolLbl"
        Me.TolLbl.Size = New System.Drawing.Size(58, 13)
        Me.TolLbl.Text = "Tolerance:"
        Me.TolLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IntTol
        '
        Me.IntTol.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.IntTol.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.IntTol, 2)
        Me.IntTol.DecimalPlaces = 3
        Me.IntTol.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.IntTol.Location = New System.Drawing.Point(275, 85)
        Me.IntTol.Margin = New System.Windows.Forms.Padding(0)
        Me.IntTol.Name = "IntTol"
        Me.IntTol.Size = New System.Drawing.Size(106, 20)
        Me.IntTol.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FacApp
        '
        Me.FacApp.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.FacApp.AutoSize = True
        Me.FacApp.Location = New System.Drawing.Point(3, 66)
        Me.FacApp.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.FacApp.Name = "FacApp"
        Me.FacApp.Size = New System.Drawing.Size(56, 17)
        Me.FacApp.Text = "Factor"
        '
        'AppLbl
        '
        Me.AppLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.AppLbl.AutoSize = True
        Me.AppLbl.Location = New System.Drawing.Point(104, 68)
        Me.AppLbl.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.AppLbl.Name = "AppLbl"
        Me.AppLbl.Size = New System.Drawing.Size(36, 13)
        Me.AppLbl.Text = "Apply:"
        Me.AppLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FacOpt
        '
        Me.FacOpt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FacOpt.BackColor = System.Drawing.SystemColors.Window
        Me.FacOpt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FacOpt.Items.AddRange(New Object() {"None", "Add", "Subtract", "Multiply", "Divide", "Invert"})
        Me.FacOpt.Location = New System.Drawing.Point(140, 64)
        Me.FacOpt.Margin = New System.Windows.Forms.Padding(0)
        Me.FacOpt.Name = "FacOpt"
        Me.FacOpt.Size = New System.Drawing.Size(74, 21)
        '
        'ValLbl
        '
        Me.ValLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ValLbl.AutoSize = True
        Me.ValLbl.Location = New System.Drawing.Point(238, 68)
        Me.ValLbl.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.ValLbl.Name = "ValLbl"
        Me.ValLbl.Size = New System.Drawing.Size(37, 13)
        Me.ValLbl.Text = "Value:"
        Me.ValLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FacVal
        '
        Me.FacVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FacVal.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.FacVal, 2)
        Me.FacVal.DecimalPlaces = 4
        Me.FacVal.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.FacVal.Location = New System.Drawing.Point(275, 64)
        Me.FacVal.Margin = New System.Windows.Forms.Padding(0)
        Me.FacVal.Name = "FacVal"
        Me.FacVal.Size = New System.Drawing.Size(106, 20)
        Me.FacVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ElvApp
        '
        Me.ElvApp.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ElvApp.AutoSize = True
        Me.ElvApp.Location = New System.Drawing.Point(3, 45)
        Me.ElvApp.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.ElvApp.Name = "ElvApp"
        Me.ElvApp.Size = New System.Drawing.Size(70, 17)
        Me.ElvApp.Text = "Elevation"
        '
        'MinLbl
        '
        Me.MinLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MinLbl.AutoSize = True
        Me.MinLbl.Location = New System.Drawing.Point(89, 47)
        Me.MinLbl.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.MinLbl.Name = "MinLbl"
        Me.MinLbl.Size = New System.Drawing.Size(51, 13)
        Me.MinLbl.Text = "Minimum:"
        Me.MinLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ElvMin
        '
        Me.ElvMin.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ElvMin.AutoSize = True
        Me.ElvMin.DecimalPlaces = 3
        Me.ElvMin.Increment = New Decimal(New Integer() {50, 0, 0, 65536})
        Me.ElvMin.Location = New System.Drawing.Point(140, 44)
        Me.ElvMin.Margin = New System.Windows.Forms.Padding(0)
        Me.ElvMin.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.ElvMin.Minimum = New Decimal(New Integer() {32767, 0, 0, -2147483648})
        Me.ElvMin.Name = "ElvMin"
        Me.ElvMin.Size = New System.Drawing.Size(74, 20)
        Me.ElvMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ElvMin.Value = New Decimal(New Integer() {32767, 0, 0, -2147483648})
        '
        'MaxLbl
        '
        Me.MaxLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MaxLbl.AutoSize = True
        Me.MaxLbl.Location = New System.Drawing.Point(221, 47)
        Me.MaxLbl.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.MaxLbl.Name = "MaxLbl"
        Me.MaxLbl.Size = New System.Drawing.Size(54, 13)
        Me.MaxLbl.Text = "Maximum:"
        Me.MaxLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ElvMax
        '
        Me.ElvMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ElvMax.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.ElvMax, 2)
        Me.ElvMax.DecimalPlaces = 3
        Me.ElvMax.Increment = New Decimal(New Integer() {50, 0, 0, 65536})
        Me.ElvMax.Location = New System.Drawing.Point(275, 44)
        Me.ElvMax.Margin = New System.Windows.Forms.Padding(0)
        Me.ElvMax.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.ElvMax.Minimum = New Decimal(New Integer() {32767, 0, 0, -2147483648})
        Me.ElvMax.Name = "ElvMax"
        Me.ElvMax.Size = New System.Drawing.Size(106, 20)
        Me.ElvMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ElvMax.Value = New Decimal(New Integer() {32767, 0, 0, 0})
        '
        'BndApp
        '
        Me.BndApp.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.BndApp.AutoSize = True
        Me.BndApp.Location = New System.Drawing.Point(3, 3)
        Me.BndApp.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.BndApp.Name = "BndApp"
        Me.BndApp.Size = New System.Drawing.Size(71, 17)
        Me.BndApp.Text = "Boundary"
        '
        'BndLbl
        '
        Me.BndLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.BndLbl.AutoSize = True
        Me.BndLbl.Location = New System.Drawing.Point(99, 5)
        Me.BndLbl.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.BndLbl.Name = "BndLbl"
        Me.BndLbl.Size = New System.Drawing.Size(41, 13)
        Me.BndLbl.Text = "Object:"
        Me.BndLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BndSel
        '
        Me.BndSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BndSel.AutoSize = True
        Me.BndSel.Location = New System.Drawing.Point(140, 0)
        Me.BndSel.Margin = New System.Windows.Forms.Padding(0)
        Me.BndSel.Name = "BndSel"
        Me.BndSel.Size = New System.Drawing.Size(74, 23)
        Me.BndSel.Text = "< Select"
        '
        'IntLb1
        '
        Me.IntLb1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.IntLb1.AutoSize = True
        Me.IntLb1.Location = New System.Drawing.Point(230, 5)
        Me.IntLb1.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.IntLb1.Name = "IntLb1"
        Me.IntLb1.Size = New System.Drawing.Size(45, 13)
        Me.IntLb1.Text = "Interval:"
        Me.IntLb1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BndSeg
        '
        Me.BndSeg.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BndSeg.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.BndSeg, 2)
        Me.BndSeg.DecimalPlaces = 1
        Me.BndSeg.Location = New System.Drawing.Point(275, 1)
        Me.BndSeg.Margin = New System.Windows.Forms.Padding(0)
        Me.BndSeg.Minimum = New Decimal(New Integer() {10, 0, 0, -2147418112})
        Me.BndSeg.Name = "BndSeg"
        Me.BndSeg.Size = New System.Drawing.Size(106, 20)
        Me.BndSeg.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DisApp
        '
        Me.DisApp.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DisApp.AutoSize = True
        Me.DisApp.Location = New System.Drawing.Point(3, 25)
        Me.DisApp.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.DisApp.Name = "DisApp"
        Me.DisApp.Size = New System.Drawing.Size(68, 17)
        Me.DisApp.Text = "Distance"
        '
        'DisLb1
        '
        Me.DisLb1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DisLb1.AutoSize = True
        Me.DisLb1.Location = New System.Drawing.Point(82, 27)
        Me.DisLb1.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.DisLb1.Name = "DisLb1"
        Me.DisLb1.Size = New System.Drawing.Size(58, 13)
        Me.DisLb1.Text = "Tolerance:"
        Me.DisLb1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DisTol
        '
        Me.DisTol.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DisTol.AutoSize = True
        Me.DisTol.DecimalPlaces = 3
        Me.DisTol.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.DisTol.Location = New System.Drawing.Point(140, 23)
        Me.DisTol.Margin = New System.Windows.Forms.Padding(0)
        Me.DisTol.Name = "DisTol"
        Me.DisTol.Size = New System.Drawing.Size(74, 20)
        Me.DisTol.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DisLb2
        '
        Me.DisLb2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DisLb2.AutoSize = True
        Me.DisLb2.Location = New System.Drawing.Point(226, 27)
        Me.DisLb2.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.DisLb2.Name = "DisLb2"
        Me.DisLb2.Size = New System.Drawing.Size(49, 13)
        Me.DisLb2.Text = "Relative:"
        Me.DisLb2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DisRel
        '
        Me.DisRel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DisRel.BackColor = System.Drawing.SystemColors.Window
        Me.DisRel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DisRel.Items.AddRange(New Object() {"Any", "Last"})
        Me.DisRel.Location = New System.Drawing.Point(275, 23)
        Me.DisRel.Margin = New System.Windows.Forms.Padding(0)
        Me.DisRel.Name = "DisRel"
        Me.DisRel.Size = New System.Drawing.Size(48, 21)
        '
        'DisMod
        '
        Me.DisMod.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DisMod.BackColor = System.Drawing.SystemColors.Window
        Me.DisMod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DisMod.Items.AddRange(New Object() {"2D", "3D"})
        Me.DisMod.Location = New System.Drawing.Point(323, 23)
        Me.DisMod.Margin = New System.Windows.Forms.Padding(0)
        Me.DisMod.Name = "DisMod"
        Me.DisMod.Size = New System.Drawing.Size(58, 21)
        '
        'StaFrm
        '
        Me.StaFrm.AutoSize = True
        Me.StaFrm.Controls.Add(Me.StaLyo)
        Me.StaFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StaFrm.Location = New System.Drawing.Point(3, 427)
        Me.StaFrm.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.StaFrm.Name = "StaFrm"
        Me.StaFrm.Size = New System.Drawing.Size(387, 67)
        Me.StaFrm.Text = "Process Status"
        '
        'StaLyo
        '
        Me.StaLyo.AutoSize = True
        Me.StaLyo.ColumnCount = 3
        Me.StaLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.StaLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.StaLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.StaLyo.Controls.Add(Me.PrcTog, 0, 0)
        Me.StaLyo.Controls.Add(Me.CurLbl, 1, 0)
        Me.StaLyo.Controls.Add(Me.OvrPro, 2, 1)
        Me.StaLyo.Controls.Add(Me.OvrLbl, 1, 1)
        Me.StaLyo.Controls.Add(Me.CurPro, 2, 0)
        Me.StaLyo.Controls.Add(Me.OutPro, 2, 2)
        Me.StaLyo.Controls.Add(Me.Label1, 1, 2)
        Me.StaLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StaLyo.Location = New System.Drawing.Point(3, 16)
        Me.StaLyo.Name = "StaLyo"
        Me.StaLyo.RowCount = 3
        Me.StaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.StaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.StaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.StaLyo.Size = New System.Drawing.Size(381, 48)
        '
        'PrcTog
        '
        Me.PrcTog.AutoSize = True
        Me.PrcTog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcTog.Location = New System.Drawing.Point(1, 1)
        Me.PrcTog.Margin = New System.Windows.Forms.Padding(1)
        Me.PrcTog.Name = "PrcTog"
        Me.StaLyo.SetRowSpan(Me.PrcTog, 3)
        Me.PrcTog.Size = New System.Drawing.Size(39, 46)
        Me.PrcTog.Text = "Start"
        '
        'CurLbl
        '
        Me.CurLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.CurLbl.AutoSize = True
        Me.CurLbl.Location = New System.Drawing.Point(42, 1)
        Me.CurLbl.Margin = New System.Windows.Forms.Padding(1)
        Me.CurLbl.Name = "CurLbl"
        Me.CurLbl.Size = New System.Drawing.Size(44, 13)
        Me.CurLbl.Text = "Current:"
        Me.CurLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OvrPro
        '
        Me.OvrPro.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OvrPro.Location = New System.Drawing.Point(89, 18)
        Me.OvrPro.Margin = New System.Windows.Forms.Padding(2)
        Me.OvrPro.Name = "OvrPro"
        Me.OvrPro.Size = New System.Drawing.Size(290, 12)
        '
        'OvrLbl
        '
        Me.OvrLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.OvrLbl.AutoSize = True
        Me.OvrLbl.Location = New System.Drawing.Point(43, 17)
        Me.OvrLbl.Margin = New System.Windows.Forms.Padding(1)
        Me.OvrLbl.Name = "OvrLbl"
        Me.OvrLbl.Size = New System.Drawing.Size(43, 13)
        Me.OvrLbl.Text = "Overall:"
        Me.OvrLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CurPro
        '
        Me.CurPro.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CurPro.Location = New System.Drawing.Point(89, 2)
        Me.CurPro.Margin = New System.Windows.Forms.Padding(2)
        Me.CurPro.Name = "CurPro"
        Me.CurPro.Size = New System.Drawing.Size(290, 12)
        '
        'OutPro
        '
        Me.OutPro.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OutPro.Location = New System.Drawing.Point(89, 34)
        Me.OutPro.Margin = New System.Windows.Forms.Padding(2)
        Me.OutPro.Name = "OutPro"
        Me.OutPro.Size = New System.Drawing.Size(290, 12)
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(44, 33)
        Me.Label1.Margin = New System.Windows.Forms.Padding(1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 13)
        Me.Label1.Text = "Output:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OutFrm
        '
        Me.OutFrm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OutFrm.AutoSize = True
        Me.OutFrm.Controls.Add(Me.OutLyo)
        Me.OutFrm.Location = New System.Drawing.Point(3, 314)
        Me.OutFrm.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.OutFrm.Name = "OutFrm"
        Me.OutFrm.Size = New System.Drawing.Size(387, 109)
        Me.OutFrm.Text = "Output"
        '
        'OutLyo
        '
        Me.OutLyo.AutoSize = True
        Me.OutLyo.ColumnCount = 3
        Me.OutLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OutLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OutLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OutLyo.Controls.Add(Me.PntLay, 1, 2)
        Me.OutLyo.Controls.Add(Me.OutPts, 0, 2)
        Me.OutLyo.Controls.Add(Me.OutFil, 0, 3)
        Me.OutLyo.Controls.Add(Me.ExtFil, 1, 3)
        Me.OutLyo.Controls.Add(Me.ExtSel, 2, 3)
        Me.OutLyo.Controls.Add(Me.OutTin, 0, 0)
        Me.OutLyo.Controls.Add(Me.TinNam, 1, 0)
        Me.OutLyo.Controls.Add(Me.OutGrd, 0, 1)
        Me.OutLyo.Controls.Add(Me.GrdNam, 1, 1)
        Me.OutLyo.Controls.Add(Me.TinBrk, 2, 0)
        Me.OutLyo.Controls.Add(Me.GrdSiz, 2, 1)
        Me.OutLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OutLyo.Location = New System.Drawing.Point(3, 16)
        Me.OutLyo.Name = "OutLyo"
        Me.OutLyo.RowCount = 4
        Me.OutLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OutLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OutLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OutLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OutLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OutLyo.Size = New System.Drawing.Size(381, 90)
        '
        'PntLay
        '
        Me.PntLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PntLay.Location = New System.Drawing.Point(87, 46)
        Me.PntLay.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.PntLay.Name = "PntLay"
        Me.PntLay.Size = New System.Drawing.Size(250, 20)
        '
        'OutPts
        '
        Me.OutPts.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.OutPts.AutoSize = True
        Me.OutPts.Location = New System.Drawing.Point(3, 47)
        Me.OutPts.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.OutPts.Name = "OutPts"
        Me.OutPts.Size = New System.Drawing.Size(82, 17)
        Me.OutPts.Text = "Draw Points"
        '
        'OutFil
        '
        Me.OutFil.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.OutFil.AutoSize = True
        Me.OutFil.Location = New System.Drawing.Point(3, 70)
        Me.OutFil.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.OutFil.Name = "OutFil"
        Me.OutFil.Size = New System.Drawing.Size(76, 17)
        Me.OutFil.Text = "Output File"
        '
        'ExtFil
        '
        Me.ExtFil.AcceptsReturn = True
        Me.ExtFil.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExtFil.BackColor = System.Drawing.SystemColors.Control
        Me.ExtFil.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ExtFil.Location = New System.Drawing.Point(87, 68)
        Me.ExtFil.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.ExtFil.MaxLength = 0
        Me.ExtFil.Name = "ExtFil"
        Me.ExtFil.ReadOnly = True
        Me.ExtFil.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ExtFil.Size = New System.Drawing.Size(250, 20)
        '
        'ExtSel
        '
        Me.ExtSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExtSel.Location = New System.Drawing.Point(341, 68)
        Me.ExtSel.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.ExtSel.Name = "ExtSel"
        Me.ExtSel.Size = New System.Drawing.Size(38, 21)
        Me.ExtSel.Text = "..."
        Me.TooTip.SetToolTip(Me.ExtSel, "Select Output File")
        '
        'OutTin
        '
        Me.OutTin.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.OutTin.AutoSize = True
        Me.OutTin.Location = New System.Drawing.Point(3, 3)
        Me.OutTin.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.OutTin.Name = "OutTin"
        Me.OutTin.Size = New System.Drawing.Size(77, 17)
        Me.OutTin.Text = "TinSurface"
        '
        'TinNam
        '
        Me.TinNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TinNam.Location = New System.Drawing.Point(87, 1)
        Me.TinNam.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.TinNam.Name = "TinNam"
        Me.TinNam.Size = New System.Drawing.Size(250, 20)
        '
        'OutGrd
        '
        Me.OutGrd.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.OutGrd.AutoSize = True
        Me.OutGrd.Location = New System.Drawing.Point(3, 25)
        Me.OutGrd.Margin = New System.Windows.Forms.Padding(3, 1, 0, 1)
        Me.OutGrd.Name = "OutGrd"
        Me.OutGrd.Size = New System.Drawing.Size(81, 17)
        Me.OutGrd.Text = "GridSurface"
        '
        'GrdNam
        '
        Me.GrdNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrdNam.Location = New System.Drawing.Point(87, 24)
        Me.GrdNam.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.GrdNam.Name = "GrdNam"
        Me.GrdNam.Size = New System.Drawing.Size(250, 20)
        '
        'TinBrk
        '
        Me.TinBrk.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TinBrk.Location = New System.Drawing.Point(341, 1)
        Me.TinBrk.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.TinBrk.Name = "TinBrk"
        Me.TinBrk.Size = New System.Drawing.Size(38, 21)
        Me.TinBrk.Text = "<"
        Me.TooTip.SetToolTip(Me.TinBrk, "Select Breaklines")
        '
        'GrdSiz
        '
        Me.GrdSiz.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrdSiz.DecimalPlaces = 1
        Me.GrdSiz.Location = New System.Drawing.Point(339, 24)
        Me.GrdSiz.Margin = New System.Windows.Forms.Padding(0)
        Me.GrdSiz.Minimum = New Decimal(New Integer() {10, 0, 0, -2147418112})
        Me.GrdSiz.Name = "GrdSiz"
        Me.GrdSiz.Size = New System.Drawing.Size(42, 20)
        Me.GrdSiz.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TooTip.SetToolTip(Me.GrdSiz, "Grid Cell Size")
        '
        'RgtLyo
        '
        Me.RgtLyo.AutoSize = True
        Me.RgtLyo.ColumnCount = 2
        Me.RgtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.RgtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.RgtLyo.Controls.Add(Me.ClaGrd, 0, 0)
        Me.RgtLyo.Controls.Add(Me.ClaBar, 1, 0)
        Me.RgtLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RgtLyo.Location = New System.Drawing.Point(393, 184)
        Me.RgtLyo.Margin = New System.Windows.Forms.Padding(0)
        Me.RgtLyo.Name = "RgtLyo"
        Me.RgtLyo.RowCount = 1
        Me.FrmLyo.SetRowSpan(Me.RgtLyo, 3)
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.RgtLyo.Size = New System.Drawing.Size(285, 312)
        '
        'ClaGrd
        '
        Me.ClaGrd.AllowUserToAddRows = False
        Me.ClaGrd.AllowUserToDeleteRows = False
        Me.ClaGrd.AllowUserToResizeRows = False
        Me.ClaGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.ClaGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ClaGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.ClaGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ClaGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColUse, Me.ColCla, Me.ColLay, Me.ColCol})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ClaGrd.DefaultCellStyle = DataGridViewCellStyle6
        Me.ClaGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClaGrd.Location = New System.Drawing.Point(3, 3)
        Me.ClaGrd.MultiSelect = False
        Me.ClaGrd.Name = "ClaGrd"
        Me.ClaGrd.RowHeadersVisible = False
        Me.ClaGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ClaGrd.Size = New System.Drawing.Size(247, 306)
        '
        'ColUse
        '
        Me.ColUse.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ColUse.FillWeight = 2.0!
        Me.ColUse.HeaderText = "*"
        Me.ColUse.Name = "ColUse"
        Me.ColUse.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColUse.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ColUse.Width = 38
        '
        'ColCla
        '
        Me.ColCla.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ColCla.FillWeight = 10.0!
        Me.ColCla.HeaderText = "Classification"
        Me.ColCla.Name = "ColCla"
        Me.ColCla.ReadOnly = True
        Me.ColCla.Width = 94
        '
        'ColLay
        '
        Me.ColLay.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ColLay.FillWeight = 10.0!
        Me.ColLay.HeaderText = "Layer"
        Me.ColLay.Name = "ColLay"
        '
        'ColCol
        '
        Me.ColCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Format = "N3"
        Me.ColCol.DefaultCellStyle = DataGridViewCellStyle7
        Me.ColCol.FillWeight = 10.0!
        Me.ColCol.HeaderText = "Color"
        Me.ColCol.Name = "ColCol"
        Me.ColCol.Width = 57
        '
        'ClaBar
        '
        Me.ClaBar.Dock = System.Windows.Forms.DockStyle.None
        Me.ClaBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ClaBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClaAll, Me.ClaNon, Me.ClaInv, Me.ToolStripSeparator1, Me.ClaRes})
        Me.ClaBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ClaBar.Location = New System.Drawing.Point(253, 0)
        Me.ClaBar.Name = "ClaBar"
        Me.ClaBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ClaBar.Size = New System.Drawing.Size(32, 119)
        '
        'ClaAll
        '
        Me.ClaAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClaAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.ClaAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ClaAll.Name = "ClaAll"
        Me.ClaAll.Size = New System.Drawing.Size(30, 20)
        Me.ClaAll.Tag = "CHECK1"
        Me.ClaAll.Text = "Check All"
        '
        'ClaNon
        '
        Me.ClaNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClaNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.ClaNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ClaNon.Name = "ClaNon"
        Me.ClaNon.Size = New System.Drawing.Size(30, 20)
        Me.ClaNon.Tag = "CHECK0"
        Me.ClaNon.Text = "Clear All"
        '
        'ClaInv
        '
        Me.ClaInv.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClaInv.Image = Global.TorneTix.My.Resources.Resources.CHECK2_DK
        Me.ClaInv.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ClaInv.Name = "ClaInv"
        Me.ClaInv.Size = New System.Drawing.Size(30, 20)
        Me.ClaInv.Tag = "CHECK2"
        Me.ClaInv.Text = "Invert"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(30, 6)
        '
        'ClaRes
        '
        Me.ClaRes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClaRes.Image = Global.TorneTix.My.Resources.Resources.POWER_DK
        Me.ClaRes.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ClaRes.Name = "ClaRes"
        Me.ClaRes.Size = New System.Drawing.Size(30, 20)
        Me.ClaRes.Tag = "POWER"
        Me.ClaRes.Text = "Reset Defaults"
        '
        'StaStr
        '
        Me.StaStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StaLab})
        Me.StaStr.Location = New System.Drawing.Point(3, 496)
        Me.StaStr.Name = "StaStr"
        Me.StaStr.Size = New System.Drawing.Size(678, 22)
        '
        'StaLab
        '
        Me.StaLab.Name = "StaLab"
        Me.StaLab.Size = New System.Drawing.Size(39, 17)
        Me.StaLab.Text = "Ready"
        '
        'SurMassPoints
        '
        Me.ClientSize = New System.Drawing.Size(684, 521)
        Me.Controls.Add(Me.FrmLyo)
        Me.Controls.Add(Me.StaStr)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(700, 560)
        Me.Name = "SurMassPoints"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Mass Points Processor"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.SrcFrm.ResumeLayout(False)
        Me.SrcFrm.PerformLayout()
        Me.TopBar.ResumeLayout(False)
        Me.TopBar.PerformLayout()
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.StaFrm.ResumeLayout(False)
        Me.StaFrm.PerformLayout()
        Me.StaLyo.ResumeLayout(False)
        Me.StaLyo.PerformLayout()
        Me.OutFrm.ResumeLayout(False)
        Me.OutFrm.PerformLayout()
        Me.OutLyo.ResumeLayout(False)
        Me.OutLyo.PerformLayout()
        Me.RgtLyo.ResumeLayout(False)
        Me.RgtLyo.PerformLayout()
        Me.ClaBar.ResumeLayout(False)
        Me.ClaBar.PerformLayout()
        Me.StaStr.ResumeLayout(False)
        Me.StaStr.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
