<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ProStaElevData
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.ProGrd = New System.Windows.Forms.DataGridView()
        Me.StaCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ElvCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColLen = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColDes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ExiGrd = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TopBar = New System.Windows.Forms.ToolStrip()
        Me.DesPik = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrLod = New System.Windows.Forms.ToolStripButton()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.TbrExp = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.BotBar = New System.Windows.Forms.ToolStrip()
        Me.ExiPik = New System.Windows.Forms.ToolStripButton()
        Me.ExiLst = New System.Windows.Forms.ToolStripComboBox()
        Me.VueFrm = New System.Windows.Forms.GroupBox()
        Me.VueLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.VueLay = New System.Windows.Forms.ComboBox()
        Me.VueNam = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.VueSty = New System.Windows.Forms.ComboBox()
        Me.VueSet = New System.Windows.Forms.ComboBox()
        Me.ProLay = New System.Windows.Forms.ComboBox()
        Me.ProNam = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ProSty = New System.Windows.Forms.ComboBox()
        Me.ProSet = New System.Windows.Forms.ComboBox()
        Me.AliFrm = New System.Windows.Forms.GroupBox()
        Me.AliLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.AliLay = New System.Windows.Forms.ComboBox()
        Me.AliNam = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NamLbl = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.AliSty = New System.Windows.Forms.ComboBox()
        Me.AliSet = New System.Windows.Forms.ComboBox()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LftLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.DesFrm = New System.Windows.Forms.GroupBox()
        Me.DesLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ExiFrm = New System.Windows.Forms.GroupBox()
        Me.ExiLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ExiSet = New System.Windows.Forms.ComboBox()
        Me.ExiSty = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ExiNam = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ExiLay = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.RgtLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo.SuspendLayout()
        Me.TopBar.SuspendLayout()
        Me.BotBar.SuspendLayout()
        Me.VueFrm.SuspendLayout()
        Me.VueLyo.SuspendLayout()
        Me.AliFrm.SuspendLayout()
        Me.AliLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.LftLyo.SuspendLayout()
        Me.DesFrm.SuspendLayout()
        Me.DesLyo.SuspendLayout()
        Me.ExiFrm.SuspendLayout()
        Me.ExiLyo.SuspendLayout()
        Me.RgtLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Accept
        '
        Me.Accept.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(84, 28)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(93, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(84, 28)
        Me.Cancel.Text = "Cancel"
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.Location = New System.Drawing.Point(183, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(84, 28)
        Me.ShoHlp.Text = "Help ..."
        '
        'ProGrd
        '
        Me.ProGrd.AllowUserToDeleteRows = False
        Me.ProGrd.AllowUserToResizeRows = False
        Me.ProGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ProGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.StaCol, Me.ElvCol, Me.ColLen, Me.ColDes})
        Me.DesLyo.SetColumnSpan(Me.ProGrd, 4)
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ProGrd.DefaultCellStyle = DataGridViewCellStyle1
        Me.ProGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ProGrd.Location = New System.Drawing.Point(3, 28)
        Me.ProGrd.MultiSelect = False
        Me.ProGrd.Name = "ProGrd"
        Me.ProGrd.RowHeadersWidth = 26
        Me.ProGrd.RowTemplate.Height = 21
        Me.ProGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.ProGrd.Size = New System.Drawing.Size(394, 118)
        '
        'StaCol
        '
        Me.StaCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "0.00"
        Me.StaCol.DefaultCellStyle = DataGridViewCellStyle2
        Me.StaCol.HeaderText = "Station"
        Me.StaCol.Name = "StaCol"
        Me.StaCol.ReadOnly = True
        Me.StaCol.Width = 65
        '
        'ElvCol
        '
        Me.ElvCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "0.00"
        Me.ElvCol.DefaultCellStyle = DataGridViewCellStyle3
        Me.ElvCol.HeaderText = "Elevation"
        Me.ElvCol.Name = "ElvCol"
        Me.ElvCol.ReadOnly = True
        Me.ElvCol.Width = 76
        '
        'ColLen
        '
        Me.ColLen.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "0.00"
        Me.ColLen.DefaultCellStyle = DataGridViewCellStyle4
        Me.ColLen.HeaderText = "Length"
        Me.ColLen.Name = "ColLen"
        Me.ColLen.Width = 65
        '
        'ColDes
        '
        Me.ColDes.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColDes.DefaultCellStyle = DataGridViewCellStyle5
        Me.ColDes.HeaderText = "Description"
        Me.ColDes.Name = "ColDes"
        Me.ColDes.ReadOnly = True
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnLyo.ColumnCount = 3
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(184, 457)
        Me.BtnLyo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(270, 34)
        '
        'ExiGrd
        '
        Me.ExiGrd.AllowUserToAddRows = False
        Me.ExiGrd.AllowUserToDeleteRows = False
        Me.ExiGrd.AllowUserToResizeRows = False
        Me.ExiGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ExiGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2})
        Me.ExiLyo.SetColumnSpan(Me.ExiGrd, 4)
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ExiGrd.DefaultCellStyle = DataGridViewCellStyle6
        Me.ExiGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExiGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ExiGrd.Location = New System.Drawing.Point(3, 28)
        Me.ExiGrd.MultiSelect = False
        Me.ExiGrd.Name = "ExiGrd"
        Me.ExiGrd.RowHeadersWidth = 26
        Me.ExiGrd.RowTemplate.Height = 21
        Me.ExiGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.ExiGrd.Size = New System.Drawing.Size(394, 118)
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Format = "0.00"
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle7
        Me.DataGridViewTextBoxColumn1.HeaderText = "Station"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 65
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.Format = "0.00"
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle8
        Me.DataGridViewTextBoxColumn2.HeaderText = "Elevation"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 76
        '
        'TopBar
        '
        Me.DesLyo.SetColumnSpan(Me.TopBar, 4)
        Me.TopBar.Dock = System.Windows.Forms.DockStyle.None
        Me.TopBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TopBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DesPik, Me.SepOne, Me.TbrLod, Me.TbrSav, Me.TbrExp, Me.SepTwo, Me.TbrCpy, Me.TbrPrt, Me.TbrTbl, Me.TbrExl, Me.TbrWrd})
        Me.TopBar.Location = New System.Drawing.Point(0, 0)
        Me.TopBar.Name = "TopBar"
        Me.TopBar.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.TopBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TopBar.Size = New System.Drawing.Size(224, 25)
        '
        'DesPik
        '
        Me.DesPik.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DesPik.Image = Global.TorneTix.My.Resources.Resources.PICKHOL_DK
        Me.DesPik.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DesPik.Name = "DesPik"
        Me.DesPik.Size = New System.Drawing.Size(23, 22)
        Me.DesPik.Tag = "PICKHOL"
        Me.DesPik.Text = "Select Figure"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 25)
        '
        'TbrLod
        '
        Me.TbrLod.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrLod.Image = Global.TorneTix.My.Resources.Resources.OPEN_DK
        Me.TbrLod.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrLod.Name = "TbrLod"
        Me.TbrLod.Size = New System.Drawing.Size(23, 22)
        Me.TbrLod.Tag = "OPEN"
        Me.TbrLod.Text = "Load Data File"
        '
        'TbrSav
        '
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = Global.TorneTix.My.Resources.Resources.SAVE_DK
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(23, 22)
        Me.TbrSav.Tag = "SAVE"
        Me.TbrSav.Text = "Save Data File"
        '
        'TbrExp
        '
        Me.TbrExp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExp.Image = Global.TorneTix.My.Resources.Resources.EXPORT_DK
        Me.TbrExp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrExp.Name = "TbrExp"
        Me.TbrExp.Size = New System.Drawing.Size(23, 22)
        Me.TbrExp.Tag = "EXPORT"
        Me.TbrExp.Text = "Export Data"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 25)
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
        'TbrPrt
        '
        Me.TbrPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPrt.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.TbrPrt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrPrt.Name = "TbrPrt"
        Me.TbrPrt.Size = New System.Drawing.Size(23, 22)
        Me.TbrPrt.Tag = "PRINT"
        Me.TbrPrt.Text = "Print"
        '
        'TbrTbl
        '
        Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrTbl.Image = Global.TorneTix.My.Resources.Resources.CAD_DK
        Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrTbl.Name = "TbrTbl"
        Me.TbrTbl.Size = New System.Drawing.Size(23, 22)
        Me.TbrTbl.Tag = "CAD"
        Me.TbrTbl.Text = "Send to CAD Table"
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = Global.TorneTix.My.Resources.Resources.EXCEL_DK
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(23, 22)
        Me.TbrExl.Tag = "EXCEL"
        Me.TbrExl.Text = "Send to Excel"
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
        'BotBar
        '
        Me.ExiLyo.SetColumnSpan(Me.BotBar, 4)
        Me.BotBar.Dock = System.Windows.Forms.DockStyle.None
        Me.BotBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.BotBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExiPik, Me.ExiLst})
        Me.BotBar.Location = New System.Drawing.Point(0, 0)
        Me.BotBar.Name = "BotBar"
        Me.BotBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.BotBar.Size = New System.Drawing.Size(239, 25)
        '
        'ExiPik
        '
        Me.ExiPik.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExiPik.Image = Global.TorneTix.My.Resources.Resources.PICKHOL_DK
        Me.ExiPik.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ExiPik.Name = "ExiPik"
        Me.ExiPik.Size = New System.Drawing.Size(23, 22)
        Me.ExiPik.Tag = "PICKHOL"
        Me.ExiPik.Text = "Select Figure"
        '
        'ExiLst
        '
        Me.ExiLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ExiLst.Name = "ExiLst"
        Me.ExiLst.Size = New System.Drawing.Size(180, 25)
        Me.ExiLst.Sorted = True
        Me.ExiLst.ToolTipText = "Surface Name"
        '
        'VueFrm
        '
        Me.VueFrm.AutoSize = True
        Me.VueFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.VueFrm.Controls.Add(Me.VueLyo)
        Me.VueFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VueFrm.Location = New System.Drawing.Point(3, 133)
        Me.VueFrm.Name = "VueFrm"
        Me.VueFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.VueFrm.Size = New System.Drawing.Size(208, 124)
        Me.VueFrm.Text = "View"
        '
        'VueLyo
        '
        Me.VueLyo.AutoSize = True
        Me.VueLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.VueLyo.ColumnCount = 2
        Me.VueLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.VueLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.VueLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.VueLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.VueLyo.Controls.Add(Me.VueLay, 1, 3)
        Me.VueLyo.Controls.Add(Me.VueNam, 1, 0)
        Me.VueLyo.Controls.Add(Me.Label7, 0, 3)
        Me.VueLyo.Controls.Add(Me.Label8, 0, 0)
        Me.VueLyo.Controls.Add(Me.Label9, 0, 2)
        Me.VueLyo.Controls.Add(Me.Label11, 0, 1)
        Me.VueLyo.Controls.Add(Me.VueSty, 1, 1)
        Me.VueLyo.Controls.Add(Me.VueSet, 1, 2)
        Me.VueLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VueLyo.Location = New System.Drawing.Point(6, 19)
        Me.VueLyo.Name = "VueLyo"
        Me.VueLyo.RowCount = 4
        Me.VueLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.VueLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.VueLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.VueLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.VueLyo.Size = New System.Drawing.Size(196, 99)
        '
        'VueLay
        '
        Me.VueLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VueLay.FormattingEnabled = True
        Me.VueLay.Location = New System.Drawing.Point(45, 76)
        Me.VueLay.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.VueLay.Name = "VueLay"
        Me.VueLay.Size = New System.Drawing.Size(148, 21)
        Me.VueLay.Sorted = True
        '
        'VueNam
        '
        Me.VueNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VueNam.Location = New System.Drawing.Point(45, 2)
        Me.VueNam.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.VueNam.Name = "VueNam"
        Me.VueNam.Size = New System.Drawing.Size(148, 20)
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(5, 80)
        Me.Label7.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(36, 13)
        Me.Label7.Text = "Layer:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 5)
        Me.Label8.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(38, 13)
        Me.Label8.Text = "Name:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(1, 55)
        Me.Label9.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(40, 13)
        Me.Label9.Text = "Bands:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(8, 30)
        Me.Label11.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(33, 13)
        Me.Label11.Text = "Style:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VueSty
        '
        Me.VueSty.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VueSty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VueSty.FormattingEnabled = True
        Me.VueSty.Location = New System.Drawing.Point(45, 26)
        Me.VueSty.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.VueSty.Name = "VueSty"
        Me.VueSty.Size = New System.Drawing.Size(148, 21)
        Me.VueSty.Sorted = True
        '
        'VueSet
        '
        Me.VueSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VueSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VueSet.FormattingEnabled = True
        Me.VueSet.Location = New System.Drawing.Point(45, 51)
        Me.VueSet.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.VueSet.Name = "VueSet"
        Me.VueSet.Size = New System.Drawing.Size(148, 21)
        Me.VueSet.Sorted = True
        '
        'ProLay
        '
        Me.ProLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProLay.FormattingEnabled = True
        Me.ProLay.Location = New System.Drawing.Point(43, 176)
        Me.ProLay.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ProLay.Name = "ProLay"
        Me.ProLay.Size = New System.Drawing.Size(152, 21)
        Me.ProLay.Sorted = True
        '
        'ProNam
        '
        Me.ProNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProNam.Location = New System.Drawing.Point(43, 151)
        Me.ProNam.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ProNam.Name = "ProNam"
        Me.ProNam.Size = New System.Drawing.Size(152, 20)
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 180)
        Me.Label2.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 13)
        Me.Label2.Text = "Layer:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(1, 155)
        Me.Label4.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.Text = "Name:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(199, 180)
        Me.Label5.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 13)
        Me.Label5.Text = "Labels:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(207, 155)
        Me.Label6.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(33, 13)
        Me.Label6.Text = "Style:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ProSty
        '
        Me.ProSty.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProSty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProSty.FormattingEnabled = True
        Me.ProSty.Location = New System.Drawing.Point(244, 151)
        Me.ProSty.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ProSty.Name = "ProSty"
        Me.ProSty.Size = New System.Drawing.Size(153, 21)
        Me.ProSty.Sorted = True
        '
        'ProSet
        '
        Me.ProSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProSet.FormattingEnabled = True
        Me.ProSet.Location = New System.Drawing.Point(244, 176)
        Me.ProSet.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ProSet.Name = "ProSet"
        Me.ProSet.Size = New System.Drawing.Size(153, 21)
        Me.ProSet.Sorted = True
        '
        'AliFrm
        '
        Me.AliFrm.AutoSize = True
        Me.AliFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AliFrm.Controls.Add(Me.AliLyo)
        Me.AliFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AliFrm.Location = New System.Drawing.Point(3, 3)
        Me.AliFrm.Name = "AliFrm"
        Me.AliFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.AliFrm.Size = New System.Drawing.Size(208, 124)
        Me.AliFrm.Text = "Alignment"
        '
        'AliLyo
        '
        Me.AliLyo.AutoSize = True
        Me.AliLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AliLyo.ColumnCount = 2
        Me.AliLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.AliLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.AliLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.AliLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.AliLyo.Controls.Add(Me.AliLay, 1, 3)
        Me.AliLyo.Controls.Add(Me.AliNam, 1, 0)
        Me.AliLyo.Controls.Add(Me.Label1, 0, 3)
        Me.AliLyo.Controls.Add(Me.NamLbl, 0, 0)
        Me.AliLyo.Controls.Add(Me.Label3, 0, 2)
        Me.AliLyo.Controls.Add(Me.Label10, 0, 1)
        Me.AliLyo.Controls.Add(Me.AliSty, 1, 1)
        Me.AliLyo.Controls.Add(Me.AliSet, 1, 2)
        Me.AliLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AliLyo.Location = New System.Drawing.Point(6, 19)
        Me.AliLyo.Name = "AliLyo"
        Me.AliLyo.RowCount = 4
        Me.AliLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AliLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AliLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AliLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AliLyo.Size = New System.Drawing.Size(196, 99)
        '
        'AliLay
        '
        Me.AliLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AliLay.FormattingEnabled = True
        Me.AliLay.Location = New System.Drawing.Point(46, 76)
        Me.AliLay.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.AliLay.Name = "AliLay"
        Me.AliLay.Size = New System.Drawing.Size(147, 21)
        Me.AliLay.Sorted = True
        '
        'AliNam
        '
        Me.AliNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AliNam.Location = New System.Drawing.Point(46, 2)
        Me.AliNam.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.AliNam.Name = "AliNam"
        Me.AliNam.Size = New System.Drawing.Size(147, 20)
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 80)
        Me.Label1.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 13)
        Me.Label1.Text = "Layer:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NamLbl
        '
        Me.NamLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.NamLbl.AutoSize = True
        Me.NamLbl.Location = New System.Drawing.Point(4, 5)
        Me.NamLbl.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.NamLbl.Name = "NamLbl"
        Me.NamLbl.Size = New System.Drawing.Size(38, 13)
        Me.NamLbl.Text = "Name:"
        Me.NamLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(1, 55)
        Me.Label3.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 13)
        Me.Label3.Text = "Labels:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(9, 30)
        Me.Label10.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(33, 13)
        Me.Label10.Text = "Style:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AliSty
        '
        Me.AliSty.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AliSty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AliSty.FormattingEnabled = True
        Me.AliSty.Location = New System.Drawing.Point(46, 26)
        Me.AliSty.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.AliSty.Name = "AliSty"
        Me.AliSty.Size = New System.Drawing.Size(147, 21)
        Me.AliSty.Sorted = True
        '
        'AliSet
        '
        Me.AliSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AliSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AliSet.FormattingEnabled = True
        Me.AliSet.Location = New System.Drawing.Point(46, 51)
        Me.AliSet.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.AliSet.Name = "AliSet"
        Me.AliSet.Size = New System.Drawing.Size(147, 21)
        Me.AliSet.Sorted = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 220.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.LftLyo, 0, 0)
        Me.FrmLyo.Controls.Add(Me.RgtLyo, 1, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(638, 491)
        '
        'LftLyo
        '
        Me.LftLyo.ColumnCount = 1
        Me.LftLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.LftLyo.Controls.Add(Me.DesFrm, 0, 0)
        Me.LftLyo.Controls.Add(Me.ExiFrm, 0, 1)
        Me.LftLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LftLyo.Location = New System.Drawing.Point(3, 3)
        Me.LftLyo.Name = "LftLyo"
        Me.LftLyo.RowCount = 2
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.LftLyo.Size = New System.Drawing.Size(412, 448)
        '
        'DesFrm
        '
        Me.DesFrm.AutoSize = True
        Me.DesFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.DesFrm.Controls.Add(Me.DesLyo)
        Me.DesFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DesFrm.Location = New System.Drawing.Point(3, 3)
        Me.DesFrm.Name = "DesFrm"
        Me.DesFrm.Size = New System.Drawing.Size(406, 218)
        Me.DesFrm.Text = "Design"
        '
        'DesLyo
        '
        Me.DesLyo.AutoSize = True
        Me.DesLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.DesLyo.ColumnCount = 4
        Me.DesLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DesLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.DesLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DesLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.DesLyo.Controls.Add(Me.ProSet, 3, 3)
        Me.DesLyo.Controls.Add(Me.ProSty, 3, 2)
        Me.DesLyo.Controls.Add(Me.Label5, 2, 3)
        Me.DesLyo.Controls.Add(Me.ProLay, 1, 3)
        Me.DesLyo.Controls.Add(Me.Label6, 2, 2)
        Me.DesLyo.Controls.Add(Me.TopBar, 0, 0)
        Me.DesLyo.Controls.Add(Me.Label2, 0, 3)
        Me.DesLyo.Controls.Add(Me.ProNam, 1, 2)
        Me.DesLyo.Controls.Add(Me.ProGrd, 0, 1)
        Me.DesLyo.Controls.Add(Me.Label4, 0, 2)
        Me.DesLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DesLyo.Location = New System.Drawing.Point(3, 16)
        Me.DesLyo.Name = "DesLyo"
        Me.DesLyo.RowCount = 4
        Me.DesLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DesLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.DesLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DesLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DesLyo.Size = New System.Drawing.Size(400, 199)
        '
        'ExiFrm
        '
        Me.ExiFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ExiFrm.Controls.Add(Me.ExiLyo)
        Me.ExiFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExiFrm.Enabled = False
        Me.ExiFrm.Location = New System.Drawing.Point(3, 227)
        Me.ExiFrm.Name = "ExiFrm"
        Me.ExiFrm.Size = New System.Drawing.Size(406, 218)
        Me.ExiFrm.Text = "Existing"
        '
        'ExiLyo
        '
        Me.ExiLyo.ColumnCount = 4
        Me.ExiLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ExiLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ExiLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ExiLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ExiLyo.Controls.Add(Me.ExiSet, 3, 3)
        Me.ExiLyo.Controls.Add(Me.ExiSty, 3, 2)
        Me.ExiLyo.Controls.Add(Me.Label14, 2, 2)
        Me.ExiLyo.Controls.Add(Me.ExiNam, 1, 2)
        Me.ExiLyo.Controls.Add(Me.Label12, 0, 2)
        Me.ExiLyo.Controls.Add(Me.ExiGrd, 0, 1)
        Me.ExiLyo.Controls.Add(Me.BotBar, 0, 0)
        Me.ExiLyo.Controls.Add(Me.Label13, 0, 3)
        Me.ExiLyo.Controls.Add(Me.ExiLay, 1, 3)
        Me.ExiLyo.Controls.Add(Me.Label15, 2, 3)
        Me.ExiLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExiLyo.Location = New System.Drawing.Point(3, 16)
        Me.ExiLyo.Name = "ExiLyo"
        Me.ExiLyo.RowCount = 4
        Me.ExiLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ExiLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ExiLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ExiLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ExiLyo.Size = New System.Drawing.Size(400, 199)
        '
        'ExiSet
        '
        Me.ExiSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExiSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ExiSet.FormattingEnabled = True
        Me.ExiSet.Location = New System.Drawing.Point(244, 176)
        Me.ExiSet.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ExiSet.Name = "ExiSet"
        Me.ExiSet.Size = New System.Drawing.Size(153, 21)
        Me.ExiSet.Sorted = True
        '
        'ExiSty
        '
        Me.ExiSty.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExiSty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ExiSty.FormattingEnabled = True
        Me.ExiSty.Location = New System.Drawing.Point(244, 151)
        Me.ExiSty.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ExiSty.Name = "ExiSty"
        Me.ExiSty.Size = New System.Drawing.Size(153, 21)
        Me.ExiSty.Sorted = True
        '
        'Label14
        '
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(207, 155)
        Me.Label14.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(33, 13)
        Me.Label14.Text = "Style:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ExiNam
        '
        Me.ExiNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExiNam.Location = New System.Drawing.Point(43, 151)
        Me.ExiNam.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ExiNam.Name = "ExiNam"
        Me.ExiNam.Size = New System.Drawing.Size(152, 20)
        '
        'Label12
        '
        Me.Label12.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(1, 155)
        Me.Label12.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(38, 13)
        Me.Label12.Text = "Name:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(3, 180)
        Me.Label13.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(36, 13)
        Me.Label13.Text = "Layer:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ExiLay
        '
        Me.ExiLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExiLay.FormattingEnabled = True
        Me.ExiLay.Location = New System.Drawing.Point(43, 176)
        Me.ExiLay.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ExiLay.Name = "ExiLay"
        Me.ExiLay.Size = New System.Drawing.Size(152, 21)
        Me.ExiLay.Sorted = True
        '
        'Label15
        '
        Me.Label15.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(199, 180)
        Me.Label15.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(41, 13)
        Me.Label15.Text = "Labels:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RgtLyo
        '
        Me.RgtLyo.ColumnCount = 1
        Me.RgtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.RgtLyo.Controls.Add(Me.AliFrm, 0, 0)
        Me.RgtLyo.Controls.Add(Me.VueFrm, 0, 1)
        Me.RgtLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RgtLyo.Location = New System.Drawing.Point(421, 3)
        Me.RgtLyo.Name = "RgtLyo"
        Me.RgtLyo.RowCount = 3
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.RgtLyo.Size = New System.Drawing.Size(214, 448)
        '
        'ProStaElevData
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(638, 491)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProStaElevData"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Profile Station/Elevation Data"
        Me.BtnLyo.ResumeLayout(False)
        Me.TopBar.ResumeLayout(False)
        Me.TopBar.PerformLayout()
        Me.BotBar.ResumeLayout(False)
        Me.BotBar.PerformLayout()
        Me.VueFrm.ResumeLayout(False)
        Me.VueFrm.PerformLayout()
        Me.VueLyo.ResumeLayout(False)
        Me.VueLyo.PerformLayout()
        Me.AliFrm.ResumeLayout(False)
        Me.AliFrm.PerformLayout()
        Me.AliLyo.ResumeLayout(False)
        Me.AliLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.LftLyo.ResumeLayout(False)
        Me.LftLyo.PerformLayout()
        Me.DesFrm.ResumeLayout(False)
        Me.DesFrm.PerformLayout()
        Me.DesLyo.ResumeLayout(False)
        Me.DesLyo.PerformLayout()
        Me.ExiFrm.ResumeLayout(False)
        Me.ExiLyo.ResumeLayout(False)
        Me.ExiLyo.PerformLayout()
        Me.RgtLyo.ResumeLayout(False)
        Me.RgtLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents ProGrd As System.Windows.Forms.DataGridView
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents AliFrm As System.Windows.Forms.GroupBox
    Friend WithEvents AliLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents NamLbl As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TopBar As System.Windows.Forms.ToolStrip
    Friend WithEvents DesPik As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents AliSty As System.Windows.Forms.ComboBox
    Friend WithEvents AliSet As System.Windows.Forms.ComboBox
    Friend WithEvents AliLay As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AliNam As System.Windows.Forms.TextBox
    Friend WithEvents ProLay As System.Windows.Forms.ComboBox
    Friend WithEvents ProNam As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ProSty As System.Windows.Forms.ComboBox
    Friend WithEvents ProSet As System.Windows.Forms.ComboBox
    Friend WithEvents VueFrm As System.Windows.Forms.GroupBox
    Friend WithEvents VueLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents VueLay As System.Windows.Forms.ComboBox
    Friend WithEvents VueNam As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents VueSty As System.Windows.Forms.ComboBox
    Friend WithEvents VueSet As System.Windows.Forms.ComboBox
    Friend WithEvents StaCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ElvCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColLen As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColDes As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TbrLod As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrExp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExiGrd As System.Windows.Forms.DataGridView
    Friend WithEvents BotBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ExiLst As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DesLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ExiPik As System.Windows.Forms.ToolStripButton
    Friend WithEvents DesFrm As System.Windows.Forms.GroupBox
    Friend WithEvents ExiFrm As System.Windows.Forms.GroupBox
    Friend WithEvents ExiLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ExiSet As System.Windows.Forms.ComboBox
    Friend WithEvents ExiSty As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ExiNam As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ExiLay As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents LftLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents RgtLyo As System.Windows.Forms.TableLayoutPanel
End Class
