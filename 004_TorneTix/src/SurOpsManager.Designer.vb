<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SurOpsManager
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
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.PrcFrm = New System.Windows.Forms.GroupBox()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.OvrPro = New System.Windows.Forms.ProgressBar()
        Me.StaStr = New System.Windows.Forms.StatusStrip()
        Me.StaLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LimStr = New System.Windows.Forms.ToolStrip()
        Me.LimApp = New System.Windows.Forms.ToolStripButton()
        Me.LimOne = New System.Windows.Forms.ToolStripSeparator()
        Me.LimLb1 = New System.Windows.Forms.ToolStripLabel()
        Me.LimLly = New System.Windows.Forms.ToolStripTextBox()
        Me.LimLb2 = New System.Windows.Forms.ToolStripLabel()
        Me.LimLlx = New System.Windows.Forms.ToolStripTextBox()
        Me.LimTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.LimLb3 = New System.Windows.Forms.ToolStripLabel()
        Me.LimUry = New System.Windows.Forms.ToolStripTextBox()
        Me.LimLb4 = New System.Windows.Forms.ToolStripLabel()
        Me.LimUrx = New System.Windows.Forms.ToolStripTextBox()
        Me.LimThr = New System.Windows.Forms.ToolStripSeparator()
        Me.LimPik = New System.Windows.Forms.ToolStripButton()
        Me.TooBar = New System.Windows.Forms.ToolStrip()
        Me.SurLst = New System.Windows.Forms.ToolStripComboBox()
        Me.TbrNew = New System.Windows.Forms.ToolStripButton()
        Me.TbrOpn = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrInf = New System.Windows.Forms.ToolStripButton()
        Me.TbrZom = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrSys = New System.Windows.Forms.ToolStripButton()
        Me.SepThr = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.SepFou = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrBro = New System.Windows.Forms.ToolStripButton()
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.OptTyp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OpsDes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OrgInd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrcFrm.SuspendLayout()
        Me.StaStr.SuspendLayout()
        Me.LimStr.SuspendLayout()
        Me.TooBar.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'PrcFrm
        '
        Me.PrcFrm.Controls.Add(Me.PrcGrd)
        Me.PrcFrm.Controls.Add(Me.OvrPro)
        Me.PrcFrm.Controls.Add(Me.StaStr)
        Me.PrcFrm.Controls.Add(Me.LimStr)
        Me.PrcFrm.Controls.Add(Me.TooBar)
        Me.PrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrcFrm.Name = "PrcFrm"
        Me.PrcFrm.Size = New System.Drawing.Size(617, 414)
        Me.PrcFrm.Text = "Process Files"
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToResizeRows = False
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.OptTyp, Me.OpsDes, Me.OrgInd})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle6
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(3, 68)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersWidth = 25
        Me.PrcGrd.RowTemplate.Height = 21
        Me.PrcGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrcGrd.Size = New System.Drawing.Size(611, 309)
        '
        'OvrPro
        '
        Me.OvrPro.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.OvrPro.Location = New System.Drawing.Point(3, 377)
        Me.OvrPro.Name = "OvrPro"
        Me.OvrPro.Size = New System.Drawing.Size(611, 12)
        Me.OvrPro.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'StaStr
        '
        Me.StaStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StaLbl})
        Me.StaStr.Location = New System.Drawing.Point(3, 389)
        Me.StaStr.Name = "StaStr"
        Me.StaStr.Size = New System.Drawing.Size(611, 22)
        Me.StaStr.SizingGrip = False
        '
        'StaLbl
        '
        Me.StaLbl.Name = "StaLbl"
        Me.StaLbl.Size = New System.Drawing.Size(0, 17)
        '
        'LimStr
        '
        Me.LimStr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.LimStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LimApp, Me.LimOne, Me.LimLb1, Me.LimLly, Me.LimLb2, Me.LimLlx, Me.LimTwo, Me.LimLb3, Me.LimUry, Me.LimLb4, Me.LimUrx, Me.LimThr, Me.LimPik})
        Me.LimStr.Location = New System.Drawing.Point(3, 42)
        Me.LimStr.Name = "LimStr"
        Me.LimStr.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.LimStr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.LimStr.Size = New System.Drawing.Size(611, 26)
        '
        'LimApp
        '
        Me.LimApp.CheckOnClick = True
        Me.LimApp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LimApp.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LimApp.Image = Global.TorneTix.My.Resources.Resources.LIMITS_DK
        Me.LimApp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.LimApp.Name = "LimApp"
        Me.LimApp.Size = New System.Drawing.Size(23, 20)
        Me.LimApp.Tag = "LIMITS"
        Me.LimApp.Text = "Apply Limits"
        Me.LimApp.ToolTipText = "Apply Limits"
        '
        'LimOne
        '
        Me.LimOne.Name = "LimOne"
        Me.LimOne.Size = New System.Drawing.Size(6, 23)
        '
        'LimLb1
        '
        Me.LimLb1.Name = "LimLb1"
        Me.LimLb1.Size = New System.Drawing.Size(34, 20)
        Me.LimLb1.Text = "LL N:"
        '
        'LimLly
        '
        Me.LimLly.Name = "LimLly"
        Me.LimLly.Size = New System.Drawing.Size(60, 23)
        '
        'LimLb2
        '
        Me.LimLb2.Name = "LimLb2"
        Me.LimLb2.Size = New System.Drawing.Size(16, 20)
        Me.LimLb2.Text = "E:"
        '
        'LimLlx
        '
        Me.LimLlx.Name = "LimLlx"
        Me.LimLlx.Size = New System.Drawing.Size(60, 23)
        '
        'LimTwo
        '
        Me.LimTwo.Name = "LimTwo"
        Me.LimTwo.Size = New System.Drawing.Size(6, 23)
        '
        'LimLb3
        '
        Me.LimLb3.Name = "LimLb3"
        Me.LimLb3.Size = New System.Drawing.Size(37, 20)
        Me.LimLb3.Text = "UR N:"
        '
        'LimUry
        '
        Me.LimUry.Name = "LimUry"
        Me.LimUry.Size = New System.Drawing.Size(60, 23)
        '
        'LimLb4
        '
        Me.LimLb4.Name = "LimLb4"
        Me.LimLb4.Size = New System.Drawing.Size(16, 20)
        Me.LimLb4.Text = "E:"
        '
        'LimUrx
        '
        Me.LimUrx.Name = "LimUrx"
        Me.LimUrx.Size = New System.Drawing.Size(60, 23)
        '
        'LimThr
        '
        Me.LimThr.Name = "LimThr"
        Me.LimThr.Size = New System.Drawing.Size(6, 23)
        '
        'LimPik
        '
        Me.LimPik.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LimPik.Image = Global.TorneTix.My.Resources.Resources.RECTDASH_DK
        Me.LimPik.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.LimPik.Name = "LimPik"
        Me.LimPik.Size = New System.Drawing.Size(23, 20)
        Me.LimPik.Tag = "RECTDASH"
        Me.LimPik.Text = "Select in Drawing"
        '
        'TooBar
        '
        Me.TooBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SurLst, Me.TbrNew, Me.TbrOpn, Me.SepOne, Me.TbrInf, Me.TbrZom, Me.SepTwo, Me.TbrSys, Me.SepThr, Me.TbrCpy, Me.TbrSav, Me.SepFou, Me.TbrBro, Me.TbrTbl, Me.TbrExl, Me.TbrWrd})
        Me.TooBar.Location = New System.Drawing.Point(3, 16)
        Me.TooBar.Name = "TooBar"
        Me.TooBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.TooBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TooBar.Size = New System.Drawing.Size(611, 26)
        '
        'SurLst
        '
        Me.SurLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SurLst.Name = "SurLst"
        Me.SurLst.Size = New System.Drawing.Size(150, 23)
        '
        'TbrNew
        '
        Me.TbrNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrNew.Image = Global.TorneTix.My.Resources.Resources.NEW_DK
        Me.TbrNew.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrNew.Name = "TbrNew"
        Me.TbrNew.Size = New System.Drawing.Size(23, 20)
        Me.TbrNew.Tag = "NEW"
        Me.TbrNew.Text = "Clear List"
        '
        'TbrOpn
        '
        Me.TbrOpn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrOpn.Image = Global.TorneTix.My.Resources.Resources.OPEN_DK
        Me.TbrOpn.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrOpn.Name = "TbrOpn"
        Me.TbrOpn.Size = New System.Drawing.Size(23, 20)
        Me.TbrOpn.Tag = "OPEN"
        Me.TbrOpn.Text = "Add Files to List"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 23)
        '
        'TbrInf
        '
        Me.TbrInf.CheckOnClick = True
        Me.TbrInf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrInf.Image = Global.TorneTix.My.Resources.Resources.INFO_DK
        Me.TbrInf.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrInf.Name = "TbrInf"
        Me.TbrInf.Size = New System.Drawing.Size(23, 20)
        Me.TbrInf.Tag = "INFO"
        Me.TbrInf.Text = "Add Available Data"
        '
        'TbrZom
        '
        Me.TbrZom.CheckOnClick = True
        Me.TbrZom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrZom.Image = Global.TorneTix.My.Resources.Resources.ZOOMRES_DK
        Me.TbrZom.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrZom.Name = "TbrZom"
        Me.TbrZom.Size = New System.Drawing.Size(23, 20)
        Me.TbrZom.Tag = "ZOOMRES"
        Me.TbrZom.Text = "Zoom Results"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 23)
        '
        'TbrSys
        '
        Me.TbrSys.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSys.Image = Global.TorneTix.My.Resources.Resources.FORM_DK
        Me.TbrSys.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrSys.Name = "TbrSys"
        Me.TbrSys.Size = New System.Drawing.Size(23, 20)
        Me.TbrSys.Tag = "FORM"
        Me.TbrSys.Text = "Set Coordinate System"
        '
        'SepThr
        '
        Me.SepThr.Name = "SepThr"
        Me.SepThr.Size = New System.Drawing.Size(6, 23)
        '
        'TbrCpy
        '
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = Global.TorneTix.My.Resources.Resources.COPY_DK
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(23, 20)
        Me.TbrCpy.Tag = "COPY"
        Me.TbrCpy.Text = "Copy"
        '
        'TbrSav
        '
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = Global.TorneTix.My.Resources.Resources.SAVE_DK
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(23, 20)
        Me.TbrSav.Tag = "SAVE"
        Me.TbrSav.Text = "Save"
        '
        'SepFou
        '
        Me.SepFou.Name = "SepFou"
        Me.SepFou.Size = New System.Drawing.Size(6, 23)
        '
        'TbrBro
        '
        Me.TbrBro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrBro.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.TbrBro.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrBro.Name = "TbrBro"
        Me.TbrBro.Size = New System.Drawing.Size(23, 20)
        Me.TbrBro.Tag = "PRINT"
        Me.TbrBro.Text = "Display in Browser"
        '
        'TbrTbl
        '
        Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrTbl.Image = Global.TorneTix.My.Resources.Resources.CAD_DK
        Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrTbl.Name = "TbrTbl"
        Me.TbrTbl.Size = New System.Drawing.Size(23, 20)
        Me.TbrTbl.Tag = "CAD"
        Me.TbrTbl.Text = "Send to CAD"
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = Global.TorneTix.My.Resources.Resources.EXCEL_DK
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(23, 20)
        Me.TbrExl.Tag = "EXCEL"
        Me.TbrExl.Text = "Send to Excel"
        '
        'TbrWrd
        '
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = Global.TorneTix.My.Resources.Resources.WORD_DK
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(23, 20)
        Me.TbrWrd.Tag = "WORD"
        Me.TbrWrd.Text = "Send to Word"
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
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.PrcFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Margin = New System.Windows.Forms.Padding(0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(623, 460)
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
        Me.BtnLyo.Location = New System.Drawing.Point(160, 423)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(303, 34)
        '
        'OptTyp
        '
        Me.OptTyp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.OptTyp.HeaderText = "Type"
        Me.OptTyp.Name = "OptTyp"
        Me.OptTyp.ReadOnly = True
        Me.OptTyp.Width = 56
        '
        'OpsDes
        '
        Me.OpsDes.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.OpsDes.HeaderText = "Description"
        Me.OpsDes.Name = "OpsDes"
        Me.OpsDes.ReadOnly = True
        '
        'OrgInd
        '
        Me.OrgInd.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.OrgInd.HeaderText = "Index"
        Me.OrgInd.Name = "OrgInd"
        Me.OrgInd.ReadOnly = True
        Me.OrgInd.Width = 58
        '
        'SurOpsManager
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(629, 466)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 240)
        Me.Name = "SurOpsManager"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Map Import"
        Me.PrcFrm.ResumeLayout(False)
        Me.PrcFrm.PerformLayout()
        Me.StaStr.ResumeLayout(False)
        Me.StaStr.PerformLayout()
        Me.LimStr.ResumeLayout(False)
        Me.LimStr.PerformLayout()
        Me.TooBar.ResumeLayout(False)
        Me.TooBar.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents PrcFrm As System.Windows.Forms.GroupBox
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents OvrPro As System.Windows.Forms.ProgressBar
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TooBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrOpn As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrSys As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SepThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepFou As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrBro As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrInf As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrZom As System.Windows.Forms.ToolStripButton
    Friend WithEvents StaStr As System.Windows.Forms.StatusStrip
    Friend WithEvents StaLbl As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LimStr As System.Windows.Forms.ToolStrip
    Friend WithEvents LimApp As System.Windows.Forms.ToolStripButton
    Friend WithEvents LimOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LimLb1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents LimLly As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents LimLb2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents LimLlx As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents LimTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LimLb3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents LimUry As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents LimLb4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents LimUrx As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents LimThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LimPik As System.Windows.Forms.ToolStripButton
    Friend WithEvents SurLst As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents OptTyp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OpsDes As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OrgInd As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
