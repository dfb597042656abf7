<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AliSample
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
        Dim DataGridViewCellStyle1 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AliSample))
        Dim DataGridViewCellStyle4 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.AliFrm = New System.Windows.Forms.GroupBox()
        Me.AliGrd = New System.Windows.Forms.DataGridView()
        Me._Field = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._Value = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CenBar = New System.Windows.Forms.ToolStrip()
        Me.AliPik = New System.Windows.Forms.ToolStripButton()
        Me.AliLst = New System.Windows.Forms.ToolStripComboBox()
        Me.BlkFrm = New System.Windows.Forms.GroupBox()
        Me.StaGrd = New System.Windows.Forms.DataGridView()
        Me._Station = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BotBar = New System.Windows.Forms.ToolStrip()
        Me.DisLbl = New System.Windows.Forms.ToolStripLabel()
        Me.SrcDis = New System.Windows.Forms.ToolStripTextBox()
        Me.SepNin = New System.Windows.Forms.ToolStripSeparator()
        Me.AddLbl = New System.Windows.Forms.ToolStripLabel()
        Me.AddBeg = New System.Windows.Forms.ToolStripTextBox()
        Me.TooLbl = New System.Windows.Forms.ToolStripLabel()
        Me.AddEnd = New System.Windows.Forms.ToolStripTextBox()
        Me.AtvLbl = New System.Windows.Forms.ToolStripLabel()
        Me.AddInc = New System.Windows.Forms.ToolStripTextBox()
        Me.AddPrc = New System.Windows.Forms.ToolStripButton()
        Me.SepThr = New System.Windows.Forms.ToolStripSeparator()
        Me.ElvLbl = New System.Windows.Forms.ToolStripLabel()
        Me.ElvSrc = New System.Windows.Forms.ToolStripComboBox()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.SepSix = New System.Windows.Forms.ToolStripSeparator()
        Me.DrwLin = New System.Windows.Forms.ToolStripButton()
        Me.DrwPnt = New System.Windows.Forms.ToolStripButton()
        Me.StaBar = New System.Windows.Forms.ToolStrip()
        Me.StaPrc = New System.Windows.Forms.ToolStripButton()
        Me.SepSev = New System.Windows.Forms.ToolStripSeparator()
        Me.StaNew = New System.Windows.Forms.ToolStripButton()
        Me.StaLod = New System.Windows.Forms.ToolStripButton()
        Me.StaSav = New System.Windows.Forms.ToolStripButton()
        Me.StaPrt = New System.Windows.Forms.ToolStripButton()
        Me.StaExp = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.StaAdd = New System.Windows.Forms.ToolStripButton()
        Me.StaDel = New System.Windows.Forms.ToolStripButton()
        Me.SepEig = New System.Windows.Forms.ToolStripSeparator()
        Me.StaCde = New System.Windows.Forms.ToolStripButton()
        Me.SepFou = New System.Windows.Forms.ToolStripSeparator()
        Me.StaCpy = New System.Windows.Forms.ToolStripButton()
        Me.StaExl = New System.Windows.Forms.ToolStripButton()
        Me.StaWrd = New System.Windows.Forms.ToolStripButton()
        Me.FigFrm = New System.Windows.Forms.GroupBox()
        Me.FigGrd = New System.Windows.Forms.DataGridView()
        Me._Status = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me._Name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ObjBar = New System.Windows.Forms.ToolStrip()
        Me.ObjMup = New System.Windows.Forms.ToolStripButton()
        Me.ObjMdn = New System.Windows.Forms.ToolStripButton()
        Me.SepFiv = New System.Windows.Forms.ToolStripSeparator()
        Me.ObjSet = New System.Windows.Forms.ToolStripButton()
        Me.ObjClr = New System.Windows.Forms.ToolStripButton()
        Me.FrmLyo.SuspendLayout()
        Me.AliFrm.SuspendLayout()
        Me.CenBar.SuspendLayout()
        Me.BlkFrm.SuspendLayout()
        Me.BotBar.SuspendLayout()
        Me.StaBar.SuspendLayout()
        Me.FigFrm.SuspendLayout()
        Me.ObjBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 170.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.AliFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BlkFrm, 1, 0)
        Me.FrmLyo.Controls.Add(Me.FigFrm, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(851, 470)
        '
        'AliFrm
        '
        Me.AliFrm.Controls.Add(Me.AliGrd)
        Me.AliFrm.Controls.Add(Me.CenBar)
        Me.AliFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AliFrm.Location = New System.Drawing.Point(3, 3)
        Me.AliFrm.Name = "AliFrm"
        Me.AliFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.AliFrm.Size = New System.Drawing.Size(164, 229)
        Me.AliFrm.Text = "Alignment Data"
        '
        'AliGrd
        '
        Me.AliGrd.AllowUserToAddRows = False
        Me.AliGrd.AllowUserToDeleteRows = False
        Me.AliGrd.AllowUserToResizeColumns = False
        Me.AliGrd.AllowUserToResizeRows = False
        Me.AliGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.AliGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.AliGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.AliGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._Field, Me._Value})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.AliGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.AliGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AliGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.AliGrd.Location = New System.Drawing.Point(6, 42)
        Me.AliGrd.MultiSelect = False
        Me.AliGrd.Name = "AliGrd"
        Me.AliGrd.ReadOnly = True
        Me.AliGrd.RowHeadersVisible = False
        Me.AliGrd.RowTemplate.Height = 18
        Me.AliGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.AliGrd.Size = New System.Drawing.Size(152, 181)
        '
        '_Field
        '
        Me._Field.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me._Field.DefaultCellStyle = DataGridViewCellStyle3
        Me._Field.HeaderText = "Field"
        Me._Field.Name = "_Field"
        Me._Field.ReadOnly = True
        Me._Field.Width = 54
        '
        '_Value
        '
        Me._Value.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me._Value.HeaderText = "Value"
        Me._Value.Name = "_Value"
        Me._Value.ReadOnly = True
        '
        'CenBar
        '
        Me.CenBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.CenBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AliPik, Me.AliLst})
        Me.CenBar.Location = New System.Drawing.Point(6, 16)
        Me.CenBar.Name = "CenBar"
        Me.CenBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.CenBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.CenBar.Size = New System.Drawing.Size(152, 26)
        '
        'AliPik
        '
        Me.AliPik.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AliPik.Image = Global.TorneTix.My.Resources.Resources.PICKOBJ_DK
        Me.AliPik.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AliPik.Name = "AliPik"
        Me.AliPik.Size = New System.Drawing.Size(23, 20)
        Me.AliPik.Tag = "PICKOBJ"
        Me.AliPik.Text = "Select Alignment"
        '
        'AliLst
        '
        Me.AliLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AliLst.Name = "AliLst"
        Me.AliLst.Size = New System.Drawing.Size(127, 23)
        Me.AliLst.Sorted = True
        '
        'BlkFrm
        '
        Me.BlkFrm.Controls.Add(Me.StaGrd)
        Me.BlkFrm.Controls.Add(Me.BotBar)
        Me.BlkFrm.Controls.Add(Me.StaBar)
        Me.BlkFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkFrm.Location = New System.Drawing.Point(173, 3)
        Me.BlkFrm.Name = "BlkFrm"
        Me.BlkFrm.Padding = New System.Windows.Forms.Padding(4, 3, 6, 6)
        Me.FrmLyo.SetRowSpan(Me.BlkFrm, 2)
        Me.BlkFrm.Size = New System.Drawing.Size(675, 464)
        Me.BlkFrm.Text = "Station Sample Data"
        '
        'StaGrd
        '
        Me.StaGrd.AllowUserToDeleteRows = False
        Me.StaGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.StaGrd.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.StaGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.StaGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.StaGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.StaGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._Station})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.StaGrd.DefaultCellStyle = DataGridViewCellStyle5
        Me.StaGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StaGrd.Location = New System.Drawing.Point(29, 41)
        Me.StaGrd.Name = "StaGrd"
        Me.StaGrd.RowHeadersWidth = 24
        Me.StaGrd.RowTemplate.Height = 18
        Me.StaGrd.Size = New System.Drawing.Size(640, 417)
        '
        '_Station
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight
        DataGridViewCellStyle6.Format = "0+00.00"
        DataGridViewCellStyle6.NullValue = Nothing
        Me._Station.DefaultCellStyle = DataGridViewCellStyle6
        Me._Station.HeaderText = "Station"
        Me._Station.Name = "_Station"
        '
        'BotBar
        '
        Me.BotBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.BotBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DisLbl, Me.SrcDis, Me.SepNin, Me.AddLbl, Me.AddBeg, Me.TooLbl, Me.AddEnd, Me.AtvLbl, Me.AddInc, Me.AddPrc, Me.SepThr, Me.ElvLbl, Me.ElvSrc, Me.ShoHlp, Me.SepSix, Me.DrwLin, Me.DrwPnt})
        Me.BotBar.Location = New System.Drawing.Point(29, 16)
        Me.BotBar.Name = "BotBar"
        Me.BotBar.Padding = New System.Windows.Forms.Padding(0)
        Me.BotBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.BotBar.Size = New System.Drawing.Size(640, 25)
        '
        'DisLbl
        '
        Me.DisLbl.Name = "DisLbl"
        Me.DisLbl.Size = New System.Drawing.Size(53, 22)
        Me.DisLbl.Text = "MaxDist:"
        '
        'SrcDis
        '
        Me.SrcDis.AutoSize = False
        Me.SrcDis.Name = "SrcDis"
        Me.SrcDis.Size = New System.Drawing.Size(39, 25)
        Me.SrcDis.Text = "50.0"
        Me.SrcDis.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SepNin
        '
        Me.SepNin.Name = "SepNin"
        Me.SepNin.Size = New System.Drawing.Size(6, 25)
        '
        'AddLbl
        '
        Me.AddLbl.Name = "AddLbl"
        Me.AddLbl.Size = New System.Drawing.Size(29, 22)
        Me.AddLbl.Text = "Add"
        '
        'AddBeg
        '
        Me.AddBeg.AutoSize = False
        Me.AddBeg.Name = "AddBeg"
        Me.AddBeg.Size = New System.Drawing.Size(36, 25)
        Me.AddBeg.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TooLbl
        '
        Me.TooLbl.Name = "TooLbl"
        Me.TooLbl.Size = New System.Drawing.Size(18, 22)
        Me.TooLbl.Text = "to"
        '
        'AddEnd
        '
        Me.AddEnd.AutoSize = False
        Me.AddEnd.Name = "AddEnd"
        Me.AddEnd.Size = New System.Drawing.Size(36, 25)
        Me.AddEnd.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'AtvLbl
        '
        Me.AtvLbl.Name = "AtvLbl"
        Me.AtvLbl.Size = New System.Drawing.Size(17, 22)
        Me.AtvLbl.Text = "at"
        '
        'AddInc
        '
        Me.AddInc.AutoSize = False
        Me.AddInc.Name = "AddInc"
        Me.AddInc.Size = New System.Drawing.Size(36, 25)
        Me.AddInc.Text = "100.0"
        Me.AddInc.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'AddPrc
        '
        Me.AddPrc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddPrc.Image = Global.TorneTix.My.Resources.Resources.APPLY_DK
        Me.AddPrc.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AddPrc.Name = "AddPrc"
        Me.AddPrc.Size = New System.Drawing.Size(23, 22)
        Me.AddPrc.Tag = "APPLY"
        Me.AddPrc.Text = "Add Station(s) to List"
        '
        'SepThr
        '
        Me.SepThr.Name = "SepThr"
        Me.SepThr.Size = New System.Drawing.Size(6, 25)
        '
        'ElvLbl
        '
        Me.ElvLbl.Name = "ElvLbl"
        Me.ElvLbl.Size = New System.Drawing.Size(31, 22)
        Me.ElvLbl.Text = "Elev:"
        '
        'ElvSrc
        '
        Me.ElvSrc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ElvSrc.Name = "ElvSrc"
        Me.ElvSrc.Size = New System.Drawing.Size(99, 25)
        '
        'ShoHlp
        '
        Me.ShoHlp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = Global.TorneTix.My.Resources.Resources.HELP_DK
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(23, 22)
        Me.ShoHlp.Tag = "HELP"
        Me.ShoHlp.Text = "Show Help"
        '
        'SepSix
        '
        Me.SepSix.Name = "SepSix"
        Me.SepSix.Size = New System.Drawing.Size(6, 25)
        '
        'DrwLin
        '
        Me.DrwLin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DrwLin.Enabled = False
        Me.DrwLin.Image = Global.TorneTix.My.Resources.Resources.LINES_DK
        Me.DrwLin.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DrwLin.Name = "DrwLin"
        Me.DrwLin.Size = New System.Drawing.Size(23, 22)
        Me.DrwLin.Tag = "LINES"
        Me.DrwLin.Text = "Draw Sample Lines"
        '
        'DrwPnt
        '
        Me.DrwPnt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DrwPnt.Enabled = False
        Me.DrwPnt.Image = Global.TorneTix.My.Resources.Resources.POINT_DK
        Me.DrwPnt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DrwPnt.Name = "DrwPnt"
        Me.DrwPnt.Size = New System.Drawing.Size(23, 22)
        Me.DrwPnt.Tag = "POINT"
        Me.DrwPnt.Text = "Draw Points"
        '
        'StaBar
        '
        Me.StaBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.StaBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.StaBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StaPrc, Me.SepSev, Me.StaNew, Me.StaLod, Me.StaSav, Me.StaPrt, Me.StaExp, Me.SepTwo, Me.StaAdd, Me.StaDel, Me.SepEig, Me.StaCde, Me.SepFou, Me.StaCpy, Me.StaExl, Me.StaWrd})
        Me.StaBar.Location = New System.Drawing.Point(4, 16)
        Me.StaBar.Name = "StaBar"
        Me.StaBar.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.StaBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.StaBar.Size = New System.Drawing.Size(25, 442)
        '
        'StaPrc
        '
        Me.StaPrc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StaPrc.Image = Global.TorneTix.My.Resources.Resources.COG_DK
        Me.StaPrc.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.StaPrc.Name = "StaPrc"
        Me.StaPrc.Size = New System.Drawing.Size(20, 20)
        Me.StaPrc.Tag = "COG"
        Me.StaPrc.Text = "Process Grid"
        '
        'SepSev
        '
        Me.SepSev.Name = "SepSev"
        Me.SepSev.Size = New System.Drawing.Size(20, 6)
        '
        'StaNew
        '
        Me.StaNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StaNew.Image = Global.TorneTix.My.Resources.Resources.NEW_DK
        Me.StaNew.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.StaNew.Name = "StaNew"
        Me.StaNew.Size = New System.Drawing.Size(20, 20)
        Me.StaNew.Tag = "NEW"
        Me.StaNew.Text = "Clear Grid"
        '
        'StaLod
        '
        Me.StaLod.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StaLod.Image = Global.TorneTix.My.Resources.Resources.OPEN_DK
        Me.StaLod.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.StaLod.Name = "StaLod"
        Me.StaLod.Size = New System.Drawing.Size(20, 20)
        Me.StaLod.Tag = "OPEN"
        Me.StaLod.Text = "Open File"
        '
        'StaSav
        '
        Me.StaSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StaSav.Image = Global.TorneTix.My.Resources.Resources.SAVE_DK
        Me.StaSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.StaSav.Name = "StaSav"
        Me.StaSav.Size = New System.Drawing.Size(20, 20)
        Me.StaSav.Tag = "SAVE"
        Me.StaSav.Text = "Save File"
        '
        'StaPrt
        '
        Me.StaPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StaPrt.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.StaPrt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.StaPrt.Name = "StaPrt"
        Me.StaPrt.Size = New System.Drawing.Size(20, 20)
        Me.StaPrt.Tag = "PRINT"
        Me.StaPrt.Text = "Display in Browser"
        '
        'StaExp
        '
        Me.StaExp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StaExp.Image = Global.TorneTix.My.Resources.Resources.FILEEXP_DK
        Me.StaExp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.StaExp.Name = "StaExp"
        Me.StaExp.Size = New System.Drawing.Size(20, 20)
        Me.StaExp.Tag = "FILEEXP"
        Me.StaExp.Text = "Export Data to File"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(20, 6)
        '
        'StaAdd
        '
        Me.StaAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StaAdd.Image = Global.TorneTix.My.Resources.Resources.ROWADDBOT_DK
        Me.StaAdd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.StaAdd.Name = "StaAdd"
        Me.StaAdd.Size = New System.Drawing.Size(20, 20)
        Me.StaAdd.Tag = "ROWADDBOT"
        Me.StaAdd.Text = "Add Row"
        '
        'StaDel
        '
        Me.StaDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StaDel.Image = Global.TorneTix.My.Resources.Resources.ROWDELBOT_DK
        Me.StaDel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.StaDel.Name = "StaDel"
        Me.StaDel.Size = New System.Drawing.Size(20, 20)
        Me.StaDel.Tag = "ROWDELBOT"
        Me.StaDel.Text = "Delete Row"
        '
        'SepEig
        '
        Me.SepEig.Name = "SepEig"
        Me.SepEig.Size = New System.Drawing.Size(20, 6)
        '
        'StaCde
        '
        Me.StaCde.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StaCde.Image = Global.TorneTix.My.Resources.Resources.COLDELRGT_DK
        Me.StaCde.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.StaCde.Name = "StaCde"
        Me.StaCde.Size = New System.Drawing.Size(20, 20)
        Me.StaCde.Tag = "COLDELRGT"
        Me.StaCde.Text = "Delete Column"
        '
        'SepFou
        '
        Me.SepFou.Name = "SepFou"
        Me.SepFou.Size = New System.Drawing.Size(20, 6)
        '
        'StaCpy
        '
        Me.StaCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StaCpy.Image = Global.TorneTix.My.Resources.Resources.COPY_DK
        Me.StaCpy.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.StaCpy.Name = "StaCpy"
        Me.StaCpy.Size = New System.Drawing.Size(20, 20)
        Me.StaCpy.Tag = "COPY"
        Me.StaCpy.Text = "Copy"
        '
        'StaExl
        '
        Me.StaExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StaExl.Image = Global.TorneTix.My.Resources.Resources.EXCEL_DK
        Me.StaExl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.StaExl.Name = "StaExl"
        Me.StaExl.Size = New System.Drawing.Size(20, 20)
        Me.StaExl.Tag = "EXCEL"
        Me.StaExl.Text = "Export to Excel"
        '
        'StaWrd
        '
        Me.StaWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StaWrd.Image = Global.TorneTix.My.Resources.Resources.WORD_DK
        Me.StaWrd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.StaWrd.Name = "StaWrd"
        Me.StaWrd.Size = New System.Drawing.Size(20, 20)
        Me.StaWrd.Tag = "WORD"
        Me.StaWrd.Text = "Export to Word"
        '
        'FigFrm
        '
        Me.FigFrm.Controls.Add(Me.FigGrd)
        Me.FigFrm.Controls.Add(Me.ObjBar)
        Me.FigFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FigFrm.Location = New System.Drawing.Point(3, 238)
        Me.FigFrm.Name = "FigFrm"
        Me.FigFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.FigFrm.Size = New System.Drawing.Size(164, 229)
        Me.FigFrm.Text = "Related Figures"
        '
        'FigGrd
        '
        Me.FigGrd.AllowUserToAddRows = False
        Me.FigGrd.AllowUserToDeleteRows = False
        Me.FigGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FigGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.FigGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.FigGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._Status, Me._Name})
        Me.FigGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FigGrd.Location = New System.Drawing.Point(6, 42)
        Me.FigGrd.MultiSelect = False
        Me.FigGrd.Name = "FigGrd"
        Me.FigGrd.RowHeadersVisible = False
        Me.FigGrd.RowTemplate.Height = 18
        Me.FigGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.FigGrd.Size = New System.Drawing.Size(152, 181)
        '
        '_Status
        '
        Me._Status.HeaderText = "*"
        Me._Status.Name = "_Status"
        Me._Status.Width = 17
        '
        '_Name
        '
        Me._Name.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me._Name.HeaderText = "Name"
        Me._Name.Name = "_Name"
        Me._Name.ReadOnly = True
        '
        'ObjBar
        '
        Me.ObjBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ObjBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ObjMup, Me.ObjMdn, Me.SepFiv, Me.ObjSet, Me.ObjClr})
        Me.ObjBar.Location = New System.Drawing.Point(6, 16)
        Me.ObjBar.Name = "ObjBar"
        Me.ObjBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.ObjBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ObjBar.Size = New System.Drawing.Size(152, 26)
        '
        'ObjMup
        '
        Me.ObjMup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ObjMup.Image = Global.TorneTix.My.Resources.Resources.ROWMOVUPP_DK
        Me.ObjMup.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ObjMup.Name = "ObjMup"
        Me.ObjMup.Size = New System.Drawing.Size(23, 20)
        Me.ObjMup.Tag = "ROWMOVUPP"
        Me.ObjMup.Text = "Move Up"
        '
        'ObjMdn
        '
        Me.ObjMdn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ObjMdn.Image = Global.TorneTix.My.Resources.Resources.ROWMOVDNN_DK
        Me.ObjMdn.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ObjMdn.Name = "ObjMdn"
        Me.ObjMdn.Size = New System.Drawing.Size(23, 20)
        Me.ObjMdn.Tag = "ROWMOVDNN"
        Me.ObjMdn.Text = "Move Down"
        '
        'SepFiv
        '
        Me.SepFiv.Name = "SepFiv"
        Me.SepFiv.Size = New System.Drawing.Size(6, 23)
        '
        'ObjSet
        '
        Me.ObjSet.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ObjSet.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.ObjSet.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ObjSet.Name = "ObjSet"
        Me.ObjSet.Size = New System.Drawing.Size(23, 20)
        Me.ObjSet.Tag = "CHECK1"
        Me.ObjSet.Text = "Check All"
        '
        'ObjClr
        '
        Me.ObjClr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ObjClr.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.ObjClr.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ObjClr.Name = "ObjClr"
        Me.ObjClr.Size = New System.Drawing.Size(23, 20)
        Me.ObjClr.Tag = "CHECK0"
        Me.ObjClr.Text = "Clear All"
        '
        'AliSample
        '
        Me.ClientSize = New System.Drawing.Size(857, 470)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(755, 360)
        Me.Name = "AliSample"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Alignment Sample Figures"
        Me.FrmLyo.ResumeLayout(False)
        Me.AliFrm.ResumeLayout(False)
        Me.AliFrm.PerformLayout()
        Me.CenBar.ResumeLayout(False)
        Me.CenBar.PerformLayout()
        Me.BlkFrm.ResumeLayout(False)
        Me.BlkFrm.PerformLayout()
        Me.BotBar.ResumeLayout(False)
        Me.BotBar.PerformLayout()
        Me.StaBar.ResumeLayout(False)
        Me.StaBar.PerformLayout()
        Me.FigFrm.ResumeLayout(False)
        Me.FigFrm.PerformLayout()
        Me.ObjBar.ResumeLayout(False)
        Me.ObjBar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents AliFrm As GroupBox
    Friend WithEvents CenBar As ToolStrip
    Friend WithEvents BlkFrm As GroupBox
    Friend WithEvents AliPik As ToolStripButton
    Friend WithEvents StaBar As ToolStrip
    Friend WithEvents StaSav As ToolStripButton
    Friend WithEvents AliGrd As DataGridView
    Friend WithEvents StaGrd As DataGridView
    Friend WithEvents _Field As DataGridViewTextBoxColumn
    Friend WithEvents _Value As DataGridViewTextBoxColumn
    Friend WithEvents StaAdd As ToolStripButton
    Friend WithEvents StaLod As ToolStripButton
    Friend WithEvents SepTwo As ToolStripSeparator
    Friend WithEvents StaDel As ToolStripButton
    Friend WithEvents StaCpy As ToolStripButton
    Friend WithEvents StaPrt As ToolStripButton
    Friend WithEvents SepFou As ToolStripSeparator
    Friend WithEvents FigFrm As GroupBox
    Friend WithEvents ObjBar As ToolStrip
    Friend WithEvents ObjMup As ToolStripButton
    Friend WithEvents ObjMdn As ToolStripButton
    Friend WithEvents SepFiv As ToolStripSeparator
    Friend WithEvents ObjSet As ToolStripButton
    Friend WithEvents ObjClr As ToolStripButton
    Friend WithEvents StaExl As ToolStripButton
    Friend WithEvents StaNew As ToolStripButton
    Friend WithEvents StaPrc As ToolStripButton
    Friend WithEvents SepSev As ToolStripSeparator
    Friend WithEvents BotBar As ToolStrip
    Friend WithEvents AddLbl As ToolStripLabel
    Friend WithEvents AddBeg As ToolStripTextBox
    Friend WithEvents TooLbl As ToolStripLabel
    Friend WithEvents AddEnd As ToolStripTextBox
    Friend WithEvents AtvLbl As ToolStripLabel
    Friend WithEvents AddInc As ToolStripTextBox
    Friend WithEvents AddPrc As ToolStripButton
    Friend WithEvents StaWrd As ToolStripButton
    Friend WithEvents SepThr As ToolStripSeparator
    Friend WithEvents ElvLbl As ToolStripLabel
    Friend WithEvents ElvSrc As ToolStripComboBox
    Friend WithEvents SepEig As ToolStripSeparator
    Friend WithEvents StaCde As ToolStripButton
    Friend WithEvents DisLbl As ToolStripLabel
    Friend WithEvents SrcDis As ToolStripTextBox
    Friend WithEvents SepNin As ToolStripSeparator
    Friend WithEvents FigGrd As DataGridView
    Friend WithEvents _Status As DataGridViewCheckBoxColumn
    Friend WithEvents _Name As DataGridViewTextBoxColumn
    Friend WithEvents StaExp As ToolStripButton
    Friend WithEvents _Station As DataGridViewTextBoxColumn
    Friend WithEvents ShoHlp As ToolStripButton
    Friend WithEvents AliLst As ToolStripComboBox
    Friend WithEvents SepSix As ToolStripSeparator
    Friend WithEvents DrwLin As ToolStripButton
    Friend WithEvents DrwPnt As ToolStripButton
End Class
