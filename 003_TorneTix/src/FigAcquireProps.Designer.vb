<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FigAcquireProps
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
        Me.RgtLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ParLbl = New System.Windows.Forms.Label()
        Me.SitLbl = New System.Windows.Forms.Label()
        Me.ParLst = New System.Windows.Forms.ListBox()
        Me.SitLst = New System.Windows.Forms.ComboBox()
        Me.ParBar = New System.Windows.Forms.ToolStrip()
        Me.ParAll = New System.Windows.Forms.ToolStripButton()
        Me.ParNon = New System.Windows.Forms.ToolStripButton()
        Me.TblLbl = New System.Windows.Forms.Label()
        Me.TblLst = New System.Windows.Forms.ComboBox()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TblFrm = New System.Windows.Forms.GroupBox()
        Me.TblLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ResBar = New System.Windows.Forms.ToolStrip()
        Me.TbrLod = New System.Windows.Forms.ToolStripButton()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.PrmGrd = New System.Windows.Forms.DataGridView()
        Me.FldTog = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.PrcCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PntSta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PntOfs = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AddBar = New System.Windows.Forms.ToolStrip()
        Me.ProLst = New System.Windows.Forms.ToolStripComboBox()
        Me.ObjLst = New System.Windows.Forms.ToolStripComboBox()
        Me.OutAdd = New System.Windows.Forms.ToolStripButton()
        Me.ParFrm = New System.Windows.Forms.GroupBox()
        Me.CatFrm = New System.Windows.Forms.GroupBox()
        Me.CatLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.CatLbl = New System.Windows.Forms.Label()
        Me.CatLst = New System.Windows.Forms.ListBox()
        Me.CatBar = New System.Windows.Forms.ToolStrip()
        Me.CatSel = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CatAll = New System.Windows.Forms.ToolStripButton()
        Me.CatNon = New System.Windows.Forms.ToolStripButton()
        Me.RgtLyo.SuspendLayout()
        Me.ParBar.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.TblFrm.SuspendLayout()
        Me.TblLyo.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.ResBar.SuspendLayout()
        Me.AddBar.SuspendLayout()
        Me.ParFrm.SuspendLayout()
        Me.CatFrm.SuspendLayout()
        Me.CatLyo.SuspendLayout()
        Me.CatBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'RgtLyo
        '
        Me.RgtLyo.AutoSize = True
        Me.RgtLyo.ColumnCount = 3
        Me.RgtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.RgtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.RgtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.RgtLyo.Controls.Add(Me.ParLbl, 0, 1)
        Me.RgtLyo.Controls.Add(Me.SitLbl, 0, 0)
        Me.RgtLyo.Controls.Add(Me.ParLst, 1, 1)
        Me.RgtLyo.Controls.Add(Me.SitLst, 1, 0)
        Me.RgtLyo.Controls.Add(Me.ParBar, 2, 1)
        Me.RgtLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RgtLyo.Location = New System.Drawing.Point(3, 16)
        Me.RgtLyo.Name = "RgtLyo"
        Me.RgtLyo.RowCount = 2
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.RgtLyo.Size = New System.Drawing.Size(278, 152)
        '
        'ParLbl
        '
        Me.ParLbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ParLbl.AutoSize = True
        Me.ParLbl.Location = New System.Drawing.Point(3, 31)
        Me.ParLbl.Margin = New System.Windows.Forms.Padding(3, 6, 0, 0)
        Me.ParLbl.Name = "ParLbl"
        Me.ParLbl.Size = New System.Drawing.Size(38, 13)
        Me.ParLbl.Text = "Name:"
        Me.ParLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SitLbl
        '
        Me.SitLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SitLbl.AutoSize = True
        Me.SitLbl.Location = New System.Drawing.Point(13, 6)
        Me.SitLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.SitLbl.Name = "SitLbl"
        Me.SitLbl.Size = New System.Drawing.Size(28, 13)
        Me.SitLbl.Text = "Site:"
        Me.SitLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ParLst
        '
        Me.ParLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParLst.FormattingEnabled = True
        Me.ParLst.Location = New System.Drawing.Point(44, 28)
        Me.ParLst.Name = "ParLst"
        Me.ParLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ParLst.Size = New System.Drawing.Size(205, 121)
        '
        'SitLst
        '
        Me.SitLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SitLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SitLst.FormattingEnabled = True
        Me.SitLst.Location = New System.Drawing.Point(44, 2)
        Me.SitLst.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.SitLst.Name = "SitLst"
        Me.SitLst.Size = New System.Drawing.Size(205, 21)
        Me.SitLst.Sorted = True
        '
        'ParBar
        '
        Me.ParBar.Dock = System.Windows.Forms.DockStyle.None
        Me.ParBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ParBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ParAll, Me.ParNon})
        Me.ParBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ParBar.Location = New System.Drawing.Point(252, 25)
        Me.ParBar.Name = "ParBar"
        Me.ParBar.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.ParBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ParBar.Size = New System.Drawing.Size(26, 48)
        '
        'ParAll
        '
        Me.ParAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ParAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.ParAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ParAll.Name = "ParAll"
        Me.ParAll.Size = New System.Drawing.Size(22, 20)
        Me.ParAll.Tag = "CHECK1"
        Me.ParAll.Text = "Select All"
        '
        'ParNon
        '
        Me.ParNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ParNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.ParNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ParNon.Name = "ParNon"
        Me.ParNon.Size = New System.Drawing.Size(22, 20)
        Me.ParNon.Tag = "CHECK0"
        Me.ParNon.Text = "Clear All"
        '
        'TblLbl
        '
        Me.TblLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TblLbl.AutoSize = True
        Me.TblLbl.Location = New System.Drawing.Point(3, 6)
        Me.TblLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.TblLbl.Name = "TblLbl"
        Me.TblLbl.Size = New System.Drawing.Size(37, 13)
        Me.TblLbl.Text = "Table:"
        Me.TblLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TblLst
        '
        Me.TblLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TblLst.FormattingEnabled = True
        Me.TblLst.Location = New System.Drawing.Point(43, 2)
        Me.TblLst.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TblLst.Name = "TblLst"
        Me.TblLst.Size = New System.Drawing.Size(522, 21)
        Me.TblLst.Sorted = True
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLyo.AutoSize = True
        Me.BtnLyo.ColumnCount = 3
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(156, 407)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(267, 29)
        '
        'Accept
        '
        Me.Accept.AutoSize = True
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(83, 23)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.AutoSize = True
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Location = New System.Drawing.Point(92, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(83, 23)
        Me.Cancel.Text = "Cancel"
        '
        'ShoHlp
        '
        Me.ShoHlp.AutoSize = True
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.Location = New System.Drawing.Point(181, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(83, 23)
        Me.ShoHlp.Text = "Help ..."
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.Controls.Add(Me.TblFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 3)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.ParFrm, 1, 1)
        Me.FrmLyo.Controls.Add(Me.CatFrm, 1, 2)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(2, 2)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(580, 439)
        '
        'TblFrm
        '
        Me.TblFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FrmLyo.SetColumnSpan(Me.TblFrm, 2)
        Me.TblFrm.Controls.Add(Me.TblLyo)
        Me.TblFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TblFrm.Location = New System.Drawing.Point(3, 3)
        Me.TblFrm.Name = "TblFrm"
        Me.TblFrm.Size = New System.Drawing.Size(574, 44)
        Me.TblFrm.Text = "PropertySet Table"
        '
        'TblLyo
        '
        Me.TblLyo.AutoSize = True
        Me.TblLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TblLyo.ColumnCount = 2
        Me.TblLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TblLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TblLyo.Controls.Add(Me.TblLbl, 0, 0)
        Me.TblLyo.Controls.Add(Me.TblLst, 1, 0)
        Me.TblLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TblLyo.Location = New System.Drawing.Point(3, 16)
        Me.TblLyo.Name = "TblLyo"
        Me.TblLyo.RowCount = 1
        Me.TblLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TblLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TblLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TblLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TblLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TblLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TblLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TblLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TblLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TblLyo.Size = New System.Drawing.Size(568, 25)
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = True
        Me.PrmFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Location = New System.Drawing.Point(3, 53)
        Me.PrmFrm.Name = "PrmFrm"
        Me.FrmLyo.SetRowSpan(Me.PrmFrm, 2)
        Me.PrmFrm.Size = New System.Drawing.Size(284, 348)
        Me.PrmFrm.Text = "Output Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmLyo.ColumnCount = 2
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.Controls.Add(Me.ResBar, 1, 1)
        Me.PrmLyo.Controls.Add(Me.PrmGrd, 0, 1)
        Me.PrmLyo.Controls.Add(Me.AddBar, 0, 0)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 2
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.Size = New System.Drawing.Size(278, 329)
        '
        'ResBar
        '
        Me.ResBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ResBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrLod, Me.TbrSav, Me.SepTwo, Me.TbrPrt, Me.TbrTbl, Me.TbrExl, Me.TbrWrd})
        Me.ResBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ResBar.Location = New System.Drawing.Point(255, 25)
        Me.ResBar.Name = "ResBar"
        Me.ResBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.ResBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ResBar.Size = New System.Drawing.Size(23, 149)
        '
        'TbrLod
        '
        Me.TbrLod.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrLod.Image = Global.TorneTix.My.Resources.Resources.OPEN_DK
        Me.TbrLod.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrLod.Name = "TbrLod"
        Me.TbrLod.Size = New System.Drawing.Size(22, 20)
        Me.TbrLod.Tag = "OPEN"
        Me.TbrLod.Text = "Open"
        '
        'TbrSav
        '
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = Global.TorneTix.My.Resources.Resources.SAVE_DK
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(22, 20)
        Me.TbrSav.Tag = "SAVE"
        Me.TbrSav.Text = "Save"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(22, 6)
        '
        'TbrPrt
        '
        Me.TbrPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPrt.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.TbrPrt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrPrt.Name = "TbrPrt"
        Me.TbrPrt.Size = New System.Drawing.Size(22, 20)
        Me.TbrPrt.Tag = "PRINT"
        Me.TbrPrt.Text = "Display in Browser"
        '
        'TbrTbl
        '
        Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrTbl.Image = Global.TorneTix.My.Resources.Resources.CAD_DK
        Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrTbl.Name = "TbrTbl"
        Me.TbrTbl.Size = New System.Drawing.Size(22, 20)
        Me.TbrTbl.Tag = "CAD"
        Me.TbrTbl.Text = "Send to CAD"
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = Global.TorneTix.My.Resources.Resources.EXCEL_DK
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(22, 20)
        Me.TbrExl.Tag = "EXCEL"
        Me.TbrExl.Text = "Send to Excel"
        '
        'TbrWrd
        '
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = Global.TorneTix.My.Resources.Resources.WORD_DK
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(22, 20)
        Me.TbrWrd.Tag = "WORD"
        Me.TbrWrd.Text = "Send to Word"
        '
        'PrmGrd
        '
        Me.PrmGrd.AllowUserToAddRows = False
        Me.PrmGrd.AllowUserToDeleteRows = False
        Me.PrmGrd.AllowUserToResizeRows = False
        Me.PrmGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.PrmGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrmGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.PrmGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrmGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FldTog, Me.PrcCol, Me.PntSta, Me.PntOfs})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrmGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.PrmGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmGrd.Location = New System.Drawing.Point(3, 28)
        Me.PrmGrd.MultiSelect = False
        Me.PrmGrd.Name = "PrmGrd"
        Me.PrmGrd.RowHeadersVisible = False
        Me.PrmGrd.RowTemplate.Height = 20
        Me.PrmGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrmGrd.Size = New System.Drawing.Size(249, 298)
        '
        'FldTog
        '
        Me.FldTog.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.FldTog.FillWeight = 2.0!
        Me.FldTog.HeaderText = "*"
        Me.FldTog.Name = "FldTog"
        Me.FldTog.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FldTog.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.FldTog.Width = 20
        '
        'PrcCol
        '
        Me.PrcCol.FillWeight = 10.0!
        Me.PrcCol.HeaderText = "Process"
        Me.PrcCol.Name = "PrcCol"
        Me.PrcCol.ReadOnly = True
        Me.PrcCol.Width = 69
        '
        'PntSta
        '
        Me.PntSta.FillWeight = 10.0!
        Me.PntSta.HeaderText = "Object"
        Me.PntSta.Name = "PntSta"
        Me.PntSta.ReadOnly = True
        Me.PntSta.Width = 64
        '
        'PntOfs
        '
        Me.PntOfs.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PntOfs.FillWeight = 10.0!
        Me.PntOfs.HeaderText = "Field"
        Me.PntOfs.Name = "PntOfs"
        '
        'AddBar
        '
        Me.AddBar.Dock = System.Windows.Forms.DockStyle.None
        Me.AddBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.AddBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProLst, Me.ObjLst, Me.OutAdd})
        Me.AddBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.AddBar.Location = New System.Drawing.Point(0, 0)
        Me.AddBar.Name = "AddBar"
        Me.AddBar.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.AddBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.AddBar.Size = New System.Drawing.Size(225, 25)
        '
        'ProLst
        '
        Me.ProLst.AutoSize = False
        Me.ProLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProLst.Name = "ProLst"
        Me.ProLst.Size = New System.Drawing.Size(81, 23)
        Me.ProLst.Sorted = True
        '
        'ObjLst
        '
        Me.ObjLst.AutoSize = False
        Me.ObjLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ObjLst.Name = "ObjLst"
        Me.ObjLst.Size = New System.Drawing.Size(81, 23)
        Me.ObjLst.Sorted = True
        '
        'OutAdd
        '
        Me.OutAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OutAdd.Image = Global.TorneTix.My.Resources.Resources.ADD_DK
        Me.OutAdd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.OutAdd.Name = "OutAdd"
        Me.OutAdd.Size = New System.Drawing.Size(23, 22)
        Me.OutAdd.Tag = "ADD"
        Me.OutAdd.Text = "Add Output Field"
        '
        'ParFrm
        '
        Me.ParFrm.AutoSize = True
        Me.ParFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ParFrm.Controls.Add(Me.RgtLyo)
        Me.ParFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParFrm.Location = New System.Drawing.Point(293, 53)
        Me.ParFrm.Name = "ParFrm"
        Me.ParFrm.Size = New System.Drawing.Size(284, 171)
        Me.ParFrm.Text = "Parcels"
        '
        'CatFrm
        '
        Me.CatFrm.AutoSize = True
        Me.CatFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CatFrm.Controls.Add(Me.CatLyo)
        Me.CatFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CatFrm.Location = New System.Drawing.Point(293, 230)
        Me.CatFrm.Name = "CatFrm"
        Me.CatFrm.Size = New System.Drawing.Size(284, 171)
        Me.CatFrm.Text = "Catchments"
        '
        'CatLyo
        '
        Me.CatLyo.AutoSize = True
        Me.CatLyo.ColumnCount = 3
        Me.CatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.CatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.CatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.CatLyo.Controls.Add(Me.CatLbl, 0, 1)
        Me.CatLyo.Controls.Add(Me.CatLst, 1, 1)
        Me.CatLyo.Controls.Add(Me.CatBar, 2, 1)
        Me.CatLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CatLyo.Location = New System.Drawing.Point(3, 16)
        Me.CatLyo.Name = "CatLyo"
        Me.CatLyo.RowCount = 2
        Me.CatLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.CatLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.CatLyo.Size = New System.Drawing.Size(278, 152)
        '
        'CatLbl
        '
        Me.CatLbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CatLbl.AutoSize = True
        Me.CatLbl.Location = New System.Drawing.Point(3, 6)
        Me.CatLbl.Margin = New System.Windows.Forms.Padding(3, 6, 0, 0)
        Me.CatLbl.Name = "CatLbl"
        Me.CatLbl.Size = New System.Drawing.Size(38, 13)
        Me.CatLbl.Text = "Name:"
        Me.CatLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CatLst
        '
        Me.CatLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CatLst.FormattingEnabled = True
        Me.CatLst.Location = New System.Drawing.Point(44, 3)
        Me.CatLst.Name = "CatLst"
        Me.CatLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.CatLst.Size = New System.Drawing.Size(205, 146)
        Me.CatLst.Sorted = True
        '
        'CatBar
        '
        Me.CatBar.Dock = System.Windows.Forms.DockStyle.None
        Me.CatBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.CatBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CatSel, Me.ToolStripSeparator1, Me.CatAll, Me.CatNon})
        Me.CatBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.CatBar.Location = New System.Drawing.Point(252, 0)
        Me.CatBar.Name = "CatBar"
        Me.CatBar.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.CatBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.CatBar.Size = New System.Drawing.Size(26, 77)
        '
        'CatSel
        '
        Me.CatSel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CatSel.Image = Global.TorneTix.My.Resources.Resources.PICKOBJ_DK
        Me.CatSel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CatSel.Name = "CatSel"
        Me.CatSel.Size = New System.Drawing.Size(22, 20)
        Me.CatSel.Tag = "PICKOBJ"
        Me.CatSel.Text = "Select Objects"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(22, 6)
        '
        'CatAll
        '
        Me.CatAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CatAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.CatAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CatAll.Name = "CatAll"
        Me.CatAll.Size = New System.Drawing.Size(22, 20)
        Me.CatAll.Tag = "CHECK1"
        Me.CatAll.Text = "Select All"
        '
        'CatNon
        '
        Me.CatNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CatNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.CatNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CatNon.Name = "CatNon"
        Me.CatNon.Size = New System.Drawing.Size(22, 20)
        Me.CatNon.Tag = "CHECK0"
        Me.CatNon.Text = "Clear All"
        '
        'FigPropsPush
        '
        Me.ClientSize = New System.Drawing.Size(584, 441)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(480, 375)
        Me.Name = "FigPropsPush"
        Me.Padding = New System.Windows.Forms.Padding(2, 2, 2, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Figure Properties Push"
        Me.RgtLyo.ResumeLayout(False)
        Me.RgtLyo.PerformLayout()
        Me.ParBar.ResumeLayout(False)
        Me.ParBar.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.BtnLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.TblFrm.ResumeLayout(False)
        Me.TblFrm.PerformLayout()
        Me.TblLyo.ResumeLayout(False)
        Me.TblLyo.PerformLayout()
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.ResBar.ResumeLayout(False)
        Me.ResBar.PerformLayout()
        Me.AddBar.ResumeLayout(False)
        Me.AddBar.PerformLayout()
        Me.ParFrm.ResumeLayout(False)
        Me.ParFrm.PerformLayout()
        Me.CatFrm.ResumeLayout(False)
        Me.CatFrm.PerformLayout()
        Me.CatLyo.ResumeLayout(False)
        Me.CatLyo.PerformLayout()
        Me.CatBar.ResumeLayout(False)
        Me.CatBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RgtLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ParLst As System.Windows.Forms.ListBox
    Friend WithEvents SitLbl As System.Windows.Forms.Label
    Friend WithEvents SitLst As System.Windows.Forms.ComboBox
    Friend WithEvents ParLbl As System.Windows.Forms.Label
    Friend WithEvents ParBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ParAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ParNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents TblLbl As System.Windows.Forms.Label
    Friend WithEvents TblLst As System.Windows.Forms.ComboBox
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ParFrm As System.Windows.Forms.GroupBox
    Friend WithEvents CatFrm As System.Windows.Forms.GroupBox
    Friend WithEvents CatLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CatLbl As System.Windows.Forms.Label
    Friend WithEvents CatLst As System.Windows.Forms.ListBox
    Friend WithEvents CatBar As System.Windows.Forms.ToolStrip
    Friend WithEvents CatAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents CatNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents CatSel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TblFrm As System.Windows.Forms.GroupBox
    Friend WithEvents TblLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents AddBar As System.Windows.Forms.ToolStrip
    Friend WithEvents PrmGrd As System.Windows.Forms.DataGridView
    Friend WithEvents ProLst As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ObjLst As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ResBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrLod As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents OutAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents FldTog As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents PrcCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PntSta As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PntOfs As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
