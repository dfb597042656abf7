<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImgPltRasters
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TarLbl = New System.Windows.Forms.Label()
        Me.OutFol = New System.Windows.Forms.Label()
        Me.SelFol = New System.Windows.Forms.Button()
        Me.OutRep = New System.Windows.Forms.CheckBox()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.PrcFrm = New System.Windows.Forms.GroupBox()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.ChkCol = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.LyoCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HgtCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WidCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HgtPix = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WidPix = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ResCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TooBar = New System.Windows.Forms.ToolStrip()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.SepThr = New System.Windows.Forms.ToolStripSeparator()
        Me.FmtLab = New System.Windows.Forms.ToolStripLabel()
        Me.OutFmt = New System.Windows.Forms.ToolStripComboBox()
        Me.SepFou = New System.Windows.Forms.ToolStripSeparator()
        Me.PPiLab = New System.Windows.Forms.ToolStripLabel()
        Me.PPiLst = New System.Windows.Forms.ToolStripComboBox()
        Me.SelAll = New System.Windows.Forms.ToolStripButton()
        Me.SelNon = New System.Windows.Forms.ToolStripButton()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.TbrBro = New System.Windows.Forms.ToolStripButton()
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.PrmLyo.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.PrcFrm.SuspendLayout()
        Me.TooBar.SuspendLayout()
        Me.SuspendLayout()
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.ColumnCount = 3
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.Controls.Add(Me.TarLbl, 0, 0)
        Me.PrmLyo.Controls.Add(Me.OutFol, 1, 0)
        Me.PrmLyo.Controls.Add(Me.SelFol, 2, 0)
        Me.PrmLyo.Controls.Add(Me.OutRep, 1, 1)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(6, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 2
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.Size = New System.Drawing.Size(408, 49)
        Me.TarLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TarLbl.AutoSize = True
        Me.TarLbl.Location = New System.Drawing.Point(3, 6)
        Me.TarLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.TarLbl.Name = "TarLbl"
        Me.TarLbl.Size = New System.Drawing.Size(39, 13)
        Me.TarLbl.Text = "Folder:"
        Me.TarLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.OutFol.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OutFol.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.OutFol.Location = New System.Drawing.Point(45, 3)
        Me.OutFol.Margin = New System.Windows.Forms.Padding(3)
        Me.OutFol.Name = "OutFol"
        Me.OutFol.Size = New System.Drawing.Size(330, 20)
        Me.OutFol.Text = " "
        Me.OutFol.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SelFol.Location = New System.Drawing.Point(381, 3)
        Me.SelFol.Name = "SelFol"
        Me.SelFol.Size = New System.Drawing.Size(24, 20)
        Me.SelFol.Text = "..."
        Me.OutRep.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.OutRep.AutoSize = True
        Me.OutRep.Location = New System.Drawing.Point(45, 29)
        Me.OutRep.Name = "OutRep"
        Me.OutRep.Size = New System.Drawing.Size(213, 17)
        Me.OutRep.Text = "Display Report After Process Completes"
        Me.PrmFrm.AutoSize = True
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.PrmFrm.Size = New System.Drawing.Size(420, 71)
        Me.PrmFrm.Text = "Parameters"
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.PrcFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(426, 263)
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(68, 226)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(289, 34)
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(90, 28)
        Me.Accept.Text = "OK"
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Location = New System.Drawing.Point(99, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(90, 28)
        Me.Cancel.Text = "Cancel"
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.Location = New System.Drawing.Point(195, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(91, 28)
        Me.ShoHlp.Text = "Help ..."
        Me.PrcFrm.Controls.Add(Me.PrcGrd)
        Me.PrcFrm.Controls.Add(Me.TooBar)
        Me.PrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcFrm.Location = New System.Drawing.Point(3, 80)
        Me.PrcFrm.Name = "PrcFrm"
        Me.PrcFrm.Padding = New System.Windows.Forms.Padding(9, 3, 9, 9)
        Me.PrcFrm.Size = New System.Drawing.Size(420, 140)
        Me.PrcFrm.Text = "Process Images"
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.AllowUserToResizeRows = False
        Me.PrcGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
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
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ChkCol, Me.LyoCol, Me.HgtCol, Me.WidCol, Me.HgtPix, Me.WidPix, Me.ResCol})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcGrd.Location = New System.Drawing.Point(9, 42)
        Me.PrcGrd.MultiSelect = False
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcGrd.RowTemplate.Height = 20
        Me.PrcGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrcGrd.Size = New System.Drawing.Size(402, 89)
        Me.ChkCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ChkCol.FillWeight = 56.75676!
        Me.ChkCol.HeaderText = "*"
        Me.ChkCol.Name = "ChkCol"
        Me.ChkCol.Width = 17
        Me.LyoCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.LyoCol.FillWeight = 143.2432!
        Me.LyoCol.HeaderText = "Layout"
        Me.LyoCol.Name = "LyoCol"
        Me.LyoCol.ReadOnly = True
        Me.LyoCol.Width = 64
        Me.HgtCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "N2"
        Me.HgtCol.DefaultCellStyle = DataGridViewCellStyle3
        Me.HgtCol.FillWeight = 12.0!
        Me.HgtCol.HeaderText = "HGT(IN)"
        Me.HgtCol.Name = "HgtCol"
        Me.HgtCol.ReadOnly = True
        Me.HgtCol.Width = 72
        Me.WidCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "N2"
        Me.WidCol.DefaultCellStyle = DataGridViewCellStyle4
        Me.WidCol.FillWeight = 12.0!
        Me.WidCol.HeaderText = "WID(IN)"
        Me.WidCol.Name = "WidCol"
        Me.WidCol.ReadOnly = True
        Me.WidCol.Width = 71
        Me.HgtPix.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "F0"
        Me.HgtPix.DefaultCellStyle = DataGridViewCellStyle5
        Me.HgtPix.HeaderText = "HGT(PX)"
        Me.HgtPix.Name = "HgtPix"
        Me.HgtPix.ReadOnly = True
        Me.HgtPix.Width = 75
        Me.WidPix.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Format = "F0"
        Me.WidPix.DefaultCellStyle = DataGridViewCellStyle6
        Me.WidPix.HeaderText = "WID(PX)"
        Me.WidPix.Name = "WidPix"
        Me.WidPix.ReadOnly = True
        Me.WidPix.Width = 74
        Me.ResCol.HeaderText = "Results"
        Me.ResCol.Name = "ResCol"
        Me.ResCol.ReadOnly = True
        Me.TooBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelAll, Me.SelNon, Me.SepOne, Me.TbrCpy, Me.TbrSav, Me.SepTwo, Me.TbrBro, Me.TbrTbl, Me.TbrExl, Me.TbrWrd, Me.SepThr, Me.FmtLab, Me.OutFmt, Me.SepFou, Me.PPiLab, Me.PPiLst})
        Me.TooBar.Location = New System.Drawing.Point(9, 16)
        Me.TooBar.Name = "TooBar"
        Me.TooBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.TooBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TooBar.Size = New System.Drawing.Size(402, 26)
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 23)
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 23)
        Me.SepThr.Name = "SepThr"
        Me.SepThr.Size = New System.Drawing.Size(6, 23)
        Me.FmtLab.Name = "FmtLab"
        Me.FmtLab.Size = New System.Drawing.Size(33, 20)
        Me.FmtLab.Text = "FMT:"
        Me.OutFmt.AutoSize = False
        Me.OutFmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OutFmt.Items.AddRange(New Object() {"PNG"})
        Me.OutFmt.Name = "OutFmt"
        Me.OutFmt.Size = New System.Drawing.Size(60, 23)
        Me.SepFou.Name = "SepFou"
        Me.SepFou.Size = New System.Drawing.Size(6, 23)
        Me.PPiLab.Name = "PPiLab"
        Me.PPiLab.Size = New System.Drawing.Size(27, 20)
        Me.PPiLab.Text = "PPI:"
        Me.PPiLst.AutoSize = False
        Me.PPiLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PPiLst.Items.AddRange(New Object() {"100", "200", "300", "400"})
        Me.PPiLst.Name = "PPiLst"
        Me.PPiLst.Size = New System.Drawing.Size(60, 23)
        Me.SelAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.SelAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SelAll.Name = "SelAll"
        Me.SelAll.Size = New System.Drawing.Size(23, 20)
        Me.SelAll.Tag = "CHECK1"
        Me.SelAll.Text = "Select All"
        Me.SelNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.SelNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SelNon.Name = "SelNon"
        Me.SelNon.Size = New System.Drawing.Size(23, 20)
        Me.SelNon.Tag = "CHECK0"
        Me.SelNon.Text = "Clear All"
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = Global.TorneTix.My.Resources.Resources.COPY_DK
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(23, 20)
        Me.TbrCpy.Tag = "COPY"
        Me.TbrCpy.Text = "Copy"
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = Global.TorneTix.My.Resources.Resources.SAVE_DK
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(23, 20)
        Me.TbrSav.Tag = "SAVE"
        Me.TbrSav.Text = "Save"
        Me.TbrBro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrBro.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.TbrBro.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrBro.Name = "TbrBro"
        Me.TbrBro.Size = New System.Drawing.Size(23, 20)
        Me.TbrBro.Tag = "PRINT"
        Me.TbrBro.Text = "Display in Browser"
        Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrTbl.Image = Global.TorneTix.My.Resources.Resources.CAD_DK
        Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrTbl.Name = "TbrTbl"
        Me.TbrTbl.Size = New System.Drawing.Size(23, 20)
        Me.TbrTbl.Tag = "CAD"
        Me.TbrTbl.Text = "Send to CAD"
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = Global.TorneTix.My.Resources.Resources.EXCEL_DK
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(23, 20)
        Me.TbrExl.Tag = "EXCEL"
        Me.TbrExl.Text = "Send to Excel"
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = Global.TorneTix.My.Resources.Resources.WORD_DK
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(23, 20)
        Me.TbrWrd.Tag = "WORD"
        Me.TbrWrd.Text = "Send to Word"
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(432, 269)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(440, 300)
        Me.Name = "ImgPltRasters"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Image Plot World Raster"
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.PrcFrm.ResumeLayout(False)
        Me.PrcFrm.PerformLayout()
        Me.TooBar.ResumeLayout(False)
        Me.TooBar.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents PrmLyo As TableLayoutPanel
    Friend WithEvents PrmFrm As GroupBox
    Friend WithEvents FrmLyo As TableLayoutPanel
    Public WithEvents PrcFrm As GroupBox
    Friend WithEvents PrcGrd As DataGridView
    Friend WithEvents TooBar As ToolStrip
    Friend WithEvents SepOne As ToolStripSeparator
    Friend WithEvents BtnLyo As TableLayoutPanel
    Public WithEvents Accept As Button
    Public WithEvents Cancel As Button
    Public WithEvents ShoHlp As Button
    Public WithEvents TarLbl As Label
    Public WithEvents OutFol As Label
    Friend WithEvents SepTwo As ToolStripSeparator
    Friend WithEvents TbrCpy As ToolStripButton
    Friend WithEvents TbrSav As ToolStripButton
    Friend WithEvents SepThr As ToolStripSeparator
    Friend WithEvents TbrBro As ToolStripButton
    Friend WithEvents TbrTbl As ToolStripButton
    Friend WithEvents TbrExl As ToolStripButton
    Friend WithEvents TbrWrd As ToolStripButton
    Friend WithEvents SelAll As ToolStripButton
    Friend WithEvents SelNon As ToolStripButton
    Friend WithEvents SelFol As Button
    Friend WithEvents PPiLab As ToolStripLabel
    Friend WithEvents PPiLst As ToolStripComboBox
    Friend WithEvents FmtLab As ToolStripLabel
    Friend WithEvents OutFmt As ToolStripComboBox
    Friend WithEvents SepFou As ToolStripSeparator
    Friend WithEvents OutRep As CheckBox
    Friend WithEvents ChkCol As DataGridViewCheckBoxColumn
    Friend WithEvents LyoCol As DataGridViewTextBoxColumn
    Friend WithEvents HgtCol As DataGridViewTextBoxColumn
    Friend WithEvents WidCol As DataGridViewTextBoxColumn
    Friend WithEvents HgtPix As DataGridViewTextBoxColumn
    Friend WithEvents WidPix As DataGridViewTextBoxColumn
    Friend WithEvents ResCol As DataGridViewTextBoxColumn
End Class
