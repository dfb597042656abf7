<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PntDwgImport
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PntDwgImport))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DwgFil = New System.Windows.Forms.TextBox()
        Me.DwgSel = New System.Windows.Forms.Button()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ResFrm = New System.Windows.Forms.GroupBox()
        Me.GrpLst = New System.Windows.Forms.ListBox()
        Me.PntGrd = New System.Windows.Forms.DataGridView()
        Me.ColAdd = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColNum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TooBar = New System.Windows.Forms.ToolStrip()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrBro = New System.Windows.Forms.ToolStripButton()
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.CurGrd = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.ResFrm.SuspendLayout()
        Me.TooBar.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 6)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 13)
        Me.Label1.Text = "Drawing:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DwgFil
        '
        Me.DwgFil.AcceptsReturn = True
        Me.DwgFil.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DwgFil.BackColor = System.Drawing.SystemColors.Window
        Me.DwgFil.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DwgFil.Location = New System.Drawing.Point(55, 2)
        Me.DwgFil.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.DwgFil.MaxLength = 0
        Me.DwgFil.Name = "DwgFil"
        Me.DwgFil.ReadOnly = True
        Me.DwgFil.Size = New System.Drawing.Size(568, 20)
        '
        'DwgSel
        '
        Me.DwgSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DwgSel.Location = New System.Drawing.Point(629, 2)
        Me.DwgSel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.DwgSel.Name = "DwgSel"
        Me.DwgSel.Size = New System.Drawing.Size(66, 21)
        Me.DwgSel.Text = "Select ..."
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = True
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Size = New System.Drawing.Size(704, 44)
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.ColumnCount = 3
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.Controls.Add(Me.Label1, 0, 0)
        Me.PrmLyo.Controls.Add(Me.DwgSel, 2, 0)
        Me.PrmLyo.Controls.Add(Me.DwgFil, 1, 0)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 1
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.Size = New System.Drawing.Size(698, 25)
        '
        'ResFrm
        '
        Me.ResFrm.Controls.Add(Me.GroupBox1)
        Me.ResFrm.Controls.Add(Me.CurGrd)
        Me.ResFrm.Controls.Add(Me.GrpLst)
        Me.ResFrm.Controls.Add(Me.PntGrd)
        Me.ResFrm.Controls.Add(Me.TooBar)
        Me.ResFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResFrm.Location = New System.Drawing.Point(3, 53)
        Me.ResFrm.Name = "ResFrm"
        Me.ResFrm.Padding = New System.Windows.Forms.Padding(9, 3, 9, 9)
        Me.ResFrm.Size = New System.Drawing.Size(704, 472)
        Me.ResFrm.Text = "Results"
        '
        'GrpLst
        '
        Me.GrpLst.FormattingEnabled = True
        Me.GrpLst.Location = New System.Drawing.Point(23, 58)
        Me.GrpLst.Name = "GrpLst"
        Me.GrpLst.Size = New System.Drawing.Size(174, 160)
        '
        'PntGrd
        '
        Me.PntGrd.AllowUserToAddRows = False
        Me.PntGrd.AllowUserToDeleteRows = False
        Me.PntGrd.AllowUserToResizeRows = False
        Me.PntGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.PntGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PntGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.PntGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PntGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColAdd, Me.ColNum, Me.ColNam})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PntGrd.DefaultCellStyle = DataGridViewCellStyle5
        Me.PntGrd.Location = New System.Drawing.Point(239, 58)
        Me.PntGrd.MultiSelect = False
        Me.PntGrd.Name = "PntGrd"
        Me.PntGrd.RowHeadersVisible = False
        Me.PntGrd.Size = New System.Drawing.Size(176, 150)
        '
        'ColAdd
        '
        Me.ColAdd.FillWeight = 43.75!
        Me.ColAdd.HeaderText = "*"
        Me.ColAdd.Name = "ColAdd"
        Me.ColAdd.ReadOnly = True
        Me.ColAdd.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColAdd.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'ColNum
        '
        Me.ColNum.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColNum.DefaultCellStyle = DataGridViewCellStyle6
        Me.ColNum.HeaderText = "Number"
        Me.ColNum.Name = "ColNum"
        Me.ColNum.ReadOnly = True
        Me.ColNum.Width = 69
        '
        'ColNam
        '
        Me.ColNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ColNam.FillWeight = 156.25!
        Me.ColNam.HeaderText = "Name"
        Me.ColNam.Name = "ColNam"
        Me.ColNam.ReadOnly = True
        '
        'TooBar
        '
        Me.TooBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrCpy, Me.TbrSav, Me.SepOne, Me.TbrBro, Me.TbrTbl, Me.TbrExl, Me.TbrWrd, Me.ShoHlp})
        Me.TooBar.Location = New System.Drawing.Point(9, 16)
        Me.TooBar.Name = "TooBar"
        Me.TooBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.TooBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TooBar.Size = New System.Drawing.Size(686, 26)
        '
        'TbrCpy
        '
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = CType(Global.TorneTix.My.Resources.Resources.COPY_DK, System.Drawing.Image)
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(23, 20)
        Me.TbrCpy.Text = "Copy"
        '
        'TbrSav
        '
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = CType(resources.GetObject("TbrSav.Image"), System.Drawing.Image)
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(23, 20)
        Me.TbrSav.Text = "Save"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 23)
        '
        'TbrBro
        '
        Me.TbrBro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrBro.Image = CType(resources.GetObject("TbrBro.Image"), System.Drawing.Image)
        Me.TbrBro.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrBro.Name = "TbrBro"
        Me.TbrBro.Size = New System.Drawing.Size(23, 20)
        Me.TbrBro.Text = "Send to Browser"
        '
        'TbrTbl
        '
        Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrTbl.Image = CType(resources.GetObject("TbrTbl.Image"), System.Drawing.Image)
        Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrTbl.Name = "TbrTbl"
        Me.TbrTbl.Size = New System.Drawing.Size(23, 20)
        Me.TbrTbl.Text = "Send to AutoCAD"
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = CType(resources.GetObject("TbrExl.Image"), System.Drawing.Image)
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(23, 20)
        Me.TbrExl.Text = "Send to Excel"
        '
        'TbrWrd
        '
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = CType(resources.GetObject("TbrWrd.Image"), System.Drawing.Image)
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(23, 20)
        Me.TbrWrd.Text = "Send to Word"
        '
        'ShoHlp
        '
        Me.ShoHlp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = CType(resources.GetObject("ShoHlp.Image"), System.Drawing.Image)
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(23, 20)
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.ResFrm, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(710, 528)
        '
        'CurGrd
        '
        Me.CurGrd.AllowUserToAddRows = False
        Me.CurGrd.AllowUserToDeleteRows = False
        Me.CurGrd.AllowUserToResizeRows = False
        Me.CurGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.CurGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CurGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.CurGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CurGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CurGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.CurGrd.Location = New System.Drawing.Point(463, 58)
        Me.CurGrd.MultiSelect = False
        Me.CurGrd.Name = "CurGrd"
        Me.CurGrd.RowHeadersVisible = False
        Me.CurGrd.Size = New System.Drawing.Size(176, 150)
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridViewTextBoxColumn1.HeaderText = "Number"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 69
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn2.FillWeight = 156.25!
        Me.DataGridViewTextBoxColumn2.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(23, 263)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(421, 182)
        Me.GroupBox1.Text = "GroupBox1"
        '
        'PntDwgImport
        '
        Me.ClientSize = New System.Drawing.Size(710, 528)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(475, 275)
        Me.Name = "PntDwgImport"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dwg Point Import"
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.ResFrm.ResumeLayout(False)
        Me.ResFrm.PerformLayout()
        Me.TooBar.ResumeLayout(False)
        Me.TooBar.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents DwgFil As System.Windows.Forms.TextBox
    Public WithEvents DwgSel As System.Windows.Forms.Button
    Public WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Public WithEvents ResFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PntGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TooBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrBro As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ColAdd As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColNum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColNam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents GrpLst As System.Windows.Forms.ListBox
    Friend WithEvents CurGrd As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
