<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SurConvert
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
        Me.SrcFrm = New System.Windows.Forms.GroupBox()
        Me.SrcLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SrcFil = New System.Windows.Forms.TextBox()
        Me.SrcSel = New System.Windows.Forms.Button()
        Me.TarFrm = New System.Windows.Forms.GroupBox()
        Me.TarLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TarFil = New System.Windows.Forms.TextBox()
        Me.TarSel = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.TftFrm = New System.Windows.Forms.GroupBox()
        Me.TarGrd = New System.Windows.Forms.RadioButton()
        Me.TarTin = New System.Windows.Forms.RadioButton()
        Me.SftFrm = New System.Windows.Forms.GroupBox()
        Me.SrcGrd = New System.Windows.Forms.RadioButton()
        Me.SrcTin = New System.Windows.Forms.RadioButton()
        Me.SngLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.StaFrm = New System.Windows.Forms.GroupBox()
        Me.StaLbl = New System.Windows.Forms.Label()
        Me.SizFrm = New System.Windows.Forms.GroupBox()
        Me.TarSiz = New System.Windows.Forms.TextBox()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TabCon = New System.Windows.Forms.TabControl()
        Me.CnvSng = New System.Windows.Forms.TabPage()
        Me.CnvMul = New System.Windows.Forms.TabPage()
        Me.MulLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.MulPrf = New System.Windows.Forms.GroupBox()
        Me.GrdLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.MulGrd = New System.Windows.Forms.DataGridView()
        Me.ColFil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColPth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrcStr = New System.Windows.Forms.ToolStrip()
        Me.MulClr = New System.Windows.Forms.ToolStripButton()
        Me.MulAdd = New System.Windows.Forms.ToolStripButton()
        Me.MulExf = New System.Windows.Forms.GroupBox()
        Me.ExpLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ExpFmt = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.OutFol = New System.Windows.Forms.TextBox()
        Me.MulSel = New System.Windows.Forms.Button()
        Me.Frm = New System.Windows.Forms.TableLayoutPanel()
        Me.SftLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TarCsv = New System.Windows.Forms.RadioButton()
        Me.SrcFrm.SuspendLayout()
        Me.SrcLyo.SuspendLayout()
        Me.TarFrm.SuspendLayout()
        Me.TarLyo.SuspendLayout()
        Me.TftFrm.SuspendLayout()
        Me.SftFrm.SuspendLayout()
        Me.SngLyo.SuspendLayout()
        Me.StaFrm.SuspendLayout()
        Me.SizFrm.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.TabCon.SuspendLayout()
        Me.CnvSng.SuspendLayout()
        Me.CnvMul.SuspendLayout()
        Me.MulLyo.SuspendLayout()
        Me.MulPrf.SuspendLayout()
        Me.GrdLyo.SuspendLayout()
        Me.PrcStr.SuspendLayout()
        Me.MulExf.SuspendLayout()
        Me.ExpLyo.SuspendLayout()
        Me.Frm.SuspendLayout()
        Me.SftLyo.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SrcFrm
        '
        Me.SrcFrm.Controls.Add(Me.SrcLyo)
        Me.SrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcFrm.Location = New System.Drawing.Point(90, 3)
        Me.SrcFrm.Name = "SrcFrm"
        Me.SrcFrm.Size = New System.Drawing.Size(346, 90)
        Me.SrcFrm.Text = "Source File"
        '
        'SrcLyo
        '
        Me.SrcLyo.ColumnCount = 2
        Me.SrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SrcLyo.Controls.Add(Me.SrcFil, 0, 0)
        Me.SrcLyo.Controls.Add(Me.SrcSel, 1, 0)
        Me.SrcLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcLyo.Location = New System.Drawing.Point(3, 16)
        Me.SrcLyo.Name = "SrcLyo"
        Me.SrcLyo.RowCount = 1
        Me.SrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SrcLyo.Size = New System.Drawing.Size(340, 71)
        '
        'SrcFil
        '
        Me.SrcFil.AcceptsReturn = True
        Me.SrcFil.BackColor = System.Drawing.SystemColors.Window
        Me.SrcFil.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SrcFil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcFil.Location = New System.Drawing.Point(3, 3)
        Me.SrcFil.MaxLength = 0
        Me.SrcFil.Multiline = True
        Me.SrcFil.Name = "SrcFil"
        Me.SrcFil.ReadOnly = True
        Me.SrcFil.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.SrcFil.Size = New System.Drawing.Size(252, 65)
        '
        'SrcSel
        '
        Me.SrcSel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SrcSel.AutoSize = True
        Me.SrcSel.Location = New System.Drawing.Point(261, 3)
        Me.SrcSel.Name = "SrcSel"
        Me.SrcSel.Size = New System.Drawing.Size(76, 28)
        Me.SrcSel.Text = "Select ..."
        '
        'TarFrm
        '
        Me.TarFrm.Controls.Add(Me.TarLyo)
        Me.TarFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TarFrm.Location = New System.Drawing.Point(90, 99)
        Me.TarFrm.Name = "TarFrm"
        Me.TarFrm.Size = New System.Drawing.Size(346, 90)
        Me.TarFrm.Text = "Target File"
        '
        'TarLyo
        '
        Me.TarLyo.ColumnCount = 2
        Me.TarLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TarLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TarLyo.Controls.Add(Me.TarFil, 0, 0)
        Me.TarLyo.Controls.Add(Me.TarSel, 1, 0)
        Me.TarLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TarLyo.Location = New System.Drawing.Point(3, 16)
        Me.TarLyo.Name = "TarLyo"
        Me.TarLyo.RowCount = 1
        Me.TarLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TarLyo.Size = New System.Drawing.Size(340, 71)
        '
        'TarFil
        '
        Me.TarFil.AcceptsReturn = True
        Me.TarFil.BackColor = System.Drawing.SystemColors.Window
        Me.TarFil.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TarFil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TarFil.Location = New System.Drawing.Point(3, 3)
        Me.TarFil.MaxLength = 0
        Me.TarFil.Multiline = True
        Me.TarFil.Name = "TarFil"
        Me.TarFil.ReadOnly = True
        Me.TarFil.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TarFil.Size = New System.Drawing.Size(252, 65)
        '
        'TarSel
        '
        Me.TarSel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarSel.AutoSize = True
        Me.TarSel.Location = New System.Drawing.Point(261, 3)
        Me.TarSel.Name = "TarSel"
        Me.TarSel.Size = New System.Drawing.Size(76, 28)
        Me.TarSel.Text = "Select ..."
        '
        'Accept
        '
        Me.Accept.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(86, 27)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(95, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(86, 27)
        Me.Cancel.Text = "Cancel"
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.Location = New System.Drawing.Point(187, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(88, 27)
        Me.ShoHlp.Text = "Help ..."
        '
        'TftFrm
        '
        Me.TftFrm.Controls.Add(Me.TableLayoutPanel1)
        Me.TftFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TftFrm.Location = New System.Drawing.Point(3, 99)
        Me.TftFrm.Name = "TftFrm"
        Me.TftFrm.Size = New System.Drawing.Size(81, 90)
        Me.TftFrm.Text = "Target"
        '
        'TarGrd
        '
        Me.TarGrd.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TarGrd.AutoSize = True
        Me.TarGrd.Checked = True
        Me.TarGrd.Location = New System.Drawing.Point(3, 3)
        Me.TarGrd.Name = "TarGrd"
        Me.TarGrd.Size = New System.Drawing.Size(63, 17)
        Me.TarGrd.Text = "Grid File"
        '
        'TarTin
        '
        Me.TarTin.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TarTin.AutoSize = True
        Me.TarTin.Location = New System.Drawing.Point(3, 26)
        Me.TarTin.Name = "TarTin"
        Me.TarTin.Size = New System.Drawing.Size(62, 17)
        Me.TarTin.Text = "TIN File"
        '
        'SftFrm
        '
        Me.SftFrm.Controls.Add(Me.SftLyo)
        Me.SftFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SftFrm.Location = New System.Drawing.Point(3, 3)
        Me.SftFrm.Name = "SftFrm"
        Me.SftFrm.Size = New System.Drawing.Size(81, 90)
        Me.SftFrm.Text = "Source"
        '
        'SrcGrd
        '
        Me.SrcGrd.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SrcGrd.AutoSize = True
        Me.SrcGrd.Checked = True
        Me.SrcGrd.Location = New System.Drawing.Point(3, 3)
        Me.SrcGrd.Name = "SrcGrd"
        Me.SrcGrd.Size = New System.Drawing.Size(63, 17)
        Me.SrcGrd.Text = "Grid File"
        '
        'SrcTin
        '
        Me.SrcTin.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SrcTin.AutoSize = True
        Me.SrcTin.Location = New System.Drawing.Point(3, 26)
        Me.SrcTin.Name = "SrcTin"
        Me.SrcTin.Size = New System.Drawing.Size(62, 17)
        Me.SrcTin.Text = "TIN File"
        '
        'SngLyo
        '
        Me.SngLyo.ColumnCount = 2
        Me.SngLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SngLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SngLyo.Controls.Add(Me.StaFrm, 1, 2)
        Me.SngLyo.Controls.Add(Me.TftFrm, 0, 1)
        Me.SngLyo.Controls.Add(Me.SizFrm, 0, 2)
        Me.SngLyo.Controls.Add(Me.TarFrm, 1, 1)
        Me.SngLyo.Controls.Add(Me.SrcFrm, 1, 0)
        Me.SngLyo.Controls.Add(Me.SftFrm, 0, 0)
        Me.SngLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SngLyo.Location = New System.Drawing.Point(3, 3)
        Me.SngLyo.Name = "SngLyo"
        Me.SngLyo.RowCount = 3
        Me.SngLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.SngLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.SngLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SngLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.SngLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.SngLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.SngLyo.Size = New System.Drawing.Size(439, 246)
        '
        'StaFrm
        '
        Me.StaFrm.Controls.Add(Me.StaLbl)
        Me.StaFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StaFrm.Location = New System.Drawing.Point(90, 195)
        Me.StaFrm.Name = "StaFrm"
        Me.StaFrm.Padding = New System.Windows.Forms.Padding(9, 6, 9, 6)
        Me.StaFrm.Size = New System.Drawing.Size(346, 48)
        Me.StaFrm.Text = "Status"
        '
        'StaLbl
        '
        Me.StaLbl.Location = New System.Drawing.Point(9, 19)
        Me.StaLbl.Margin = New System.Windows.Forms.Padding(3)
        Me.StaLbl.Name = "StaLbl"
        Me.StaLbl.Size = New System.Drawing.Size(336, 22)
        Me.StaLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SizFrm
        '
        Me.SizFrm.Controls.Add(Me.TarSiz)
        Me.SizFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SizFrm.Location = New System.Drawing.Point(3, 195)
        Me.SizFrm.Name = "SizFrm"
        Me.SizFrm.Size = New System.Drawing.Size(81, 48)
        Me.SizFrm.Text = "Grid Size"
        '
        'TarSiz
        '
        Me.TarSiz.AcceptsReturn = True
        Me.TarSiz.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarSiz.BackColor = System.Drawing.SystemColors.Window
        Me.TarSiz.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TarSiz.Location = New System.Drawing.Point(10, 18)
        Me.TarSiz.MaxLength = 0
        Me.TarSiz.Name = "TarSiz"
        Me.TarSiz.Size = New System.Drawing.Size(65, 20)
        Me.TarSiz.Text = "2.0"
        Me.TarSiz.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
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
        Me.BtnLyo.Location = New System.Drawing.Point(90, 287)
        Me.BtnLyo.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(278, 33)
        '
        'TabCon
        '
        Me.TabCon.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.TabCon.Controls.Add(Me.CnvSng)
        Me.TabCon.Controls.Add(Me.CnvMul)
        Me.TabCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabCon.Location = New System.Drawing.Point(3, 3)
        Me.TabCon.Name = "TabCon"
        Me.TabCon.SelectedIndex = 0
        Me.TabCon.Size = New System.Drawing.Size(453, 281)
        '
        'CnvSng
        '
        Me.CnvSng.Controls.Add(Me.SngLyo)
        Me.CnvSng.Location = New System.Drawing.Point(4, 25)
        Me.CnvSng.Name = "CnvSng"
        Me.CnvSng.Padding = New System.Windows.Forms.Padding(3)
        Me.CnvSng.Size = New System.Drawing.Size(445, 252)
        Me.CnvSng.Text = "Single"
        '
        'CnvMul
        '
        Me.CnvMul.Controls.Add(Me.MulLyo)
        Me.CnvMul.Location = New System.Drawing.Point(4, 25)
        Me.CnvMul.Name = "CnvMul"
        Me.CnvMul.Size = New System.Drawing.Size(445, 252)
        Me.CnvMul.Text = "Multiple"
        '
        'MulLyo
        '
        Me.MulLyo.ColumnCount = 1
        Me.MulLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MulLyo.Controls.Add(Me.MulPrf, 0, 0)
        Me.MulLyo.Controls.Add(Me.MulExf, 0, 1)
        Me.MulLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MulLyo.Location = New System.Drawing.Point(0, 0)
        Me.MulLyo.Name = "MulLyo"
        Me.MulLyo.RowCount = 2
        Me.MulLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MulLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MulLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.MulLyo.Size = New System.Drawing.Size(445, 252)
        '
        'MulPrf
        '
        Me.MulPrf.Controls.Add(Me.GrdLyo)
        Me.MulPrf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MulPrf.Location = New System.Drawing.Point(3, 3)
        Me.MulPrf.Name = "MulPrf"
        Me.MulPrf.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.MulPrf.Size = New System.Drawing.Size(439, 167)
        Me.MulPrf.Text = "Process Files"
        '
        'GrdLyo
        '
        Me.GrdLyo.ColumnCount = 2
        Me.GrdLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.GrdLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.GrdLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.GrdLyo.Controls.Add(Me.MulGrd, 1, 0)
        Me.GrdLyo.Controls.Add(Me.PrcStr, 0, 0)
        Me.GrdLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrdLyo.Location = New System.Drawing.Point(6, 16)
        Me.GrdLyo.Name = "GrdLyo"
        Me.GrdLyo.RowCount = 1
        Me.GrdLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.GrdLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 85.0!))
        Me.GrdLyo.Size = New System.Drawing.Size(427, 145)
        '
        'MulGrd
        '
        Me.MulGrd.AllowUserToAddRows = False
        Me.MulGrd.AllowUserToDeleteRows = False
        Me.MulGrd.AllowUserToResizeRows = False
        Me.MulGrd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MulGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MulGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.MulGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MulGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColFil, Me.ColPth})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.MulGrd.DefaultCellStyle = DataGridViewCellStyle6
        Me.MulGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.MulGrd.Location = New System.Drawing.Point(27, 3)
        Me.MulGrd.MultiSelect = False
        Me.MulGrd.Name = "MulGrd"
        Me.MulGrd.RowHeadersVisible = False
        Me.MulGrd.RowTemplate.Height = 18
        Me.MulGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.MulGrd.Size = New System.Drawing.Size(397, 139)
        '
        'ColFil
        '
        Me.ColFil.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ColFil.HeaderText = "File"
        Me.ColFil.Name = "ColFil"
        Me.ColFil.ReadOnly = True
        Me.ColFil.Width = 48
        '
        'ColPth
        '
        Me.ColPth.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ColPth.HeaderText = "Path"
        Me.ColPth.Name = "ColPth"
        Me.ColPth.ReadOnly = True
        '
        'PrcStr
        '
        Me.PrcStr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.PrcStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MulClr, Me.MulAdd})
        Me.PrcStr.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.PrcStr.Location = New System.Drawing.Point(0, 0)
        Me.PrcStr.Name = "PrcStr"
        Me.PrcStr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.PrcStr.Size = New System.Drawing.Size(24, 48)
        '
        'MulClr
        '
        Me.MulClr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.MulClr.Image = Global.TorneTix.My.Resources.Resources.NEW_DK
        Me.MulClr.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MulClr.Name = "MulClr"
        Me.MulClr.Size = New System.Drawing.Size(22, 20)
        Me.MulClr.Tag = "NEW"
        Me.MulClr.Text = "Clear Grid"
        '
        'MulAdd
        '
        Me.MulAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.MulAdd.Image = Global.TorneTix.My.Resources.Resources.OPEN_DK
        Me.MulAdd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.MulAdd.Name = "MulAdd"
        Me.MulAdd.Size = New System.Drawing.Size(22, 20)
        Me.MulAdd.Tag = "OPEN"
        Me.MulAdd.Text = "Add Files"
        '
        'MulExf
        '
        Me.MulExf.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MulExf.AutoSize = True
        Me.MulExf.Controls.Add(Me.ExpLyo)
        Me.MulExf.Location = New System.Drawing.Point(3, 176)
        Me.MulExf.Name = "MulExf"
        Me.MulExf.Size = New System.Drawing.Size(439, 73)
        Me.MulExf.Text = "Output Parameters"
        '
        'ExpLyo
        '
        Me.ExpLyo.AutoSize = True
        Me.ExpLyo.ColumnCount = 3
        Me.ExpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ExpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ExpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ExpLyo.Controls.Add(Me.Label1, 0, 1)
        Me.ExpLyo.Controls.Add(Me.ExpFmt, 1, 0)
        Me.ExpLyo.Controls.Add(Me.Label6, 0, 0)
        Me.ExpLyo.Controls.Add(Me.OutFol, 1, 1)
        Me.ExpLyo.Controls.Add(Me.MulSel, 2, 1)
        Me.ExpLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExpLyo.Location = New System.Drawing.Point(3, 16)
        Me.ExpLyo.Name = "ExpLyo"
        Me.ExpLyo.RowCount = 2
        Me.ExpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ExpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ExpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ExpLyo.Size = New System.Drawing.Size(433, 54)
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.Text = "Folder:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ExpFmt
        '
        Me.ExpFmt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExpFmt.BackColor = System.Drawing.SystemColors.Window
        Me.ExpFmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ExpFmt.Location = New System.Drawing.Point(51, 3)
        Me.ExpFmt.Name = "ExpFmt"
        Me.ExpFmt.Size = New System.Drawing.Size(313, 21)
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 7)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(42, 13)
        Me.Label6.Text = "Format:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OutFol
        '
        Me.OutFol.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OutFol.Location = New System.Drawing.Point(51, 30)
        Me.OutFol.Name = "OutFol"
        Me.OutFol.Size = New System.Drawing.Size(313, 20)
        '
        'MulSel
        '
        Me.MulSel.Location = New System.Drawing.Point(370, 30)
        Me.MulSel.Name = "MulSel"
        Me.MulSel.Size = New System.Drawing.Size(60, 21)
        Me.MulSel.Text = "Select ..."
        '
        'Frm
        '
        Me.Frm.ColumnCount = 1
        Me.Frm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Frm.Controls.Add(Me.BtnLyo, 0, 1)
        Me.Frm.Controls.Add(Me.TabCon, 0, 0)
        Me.Frm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Frm.Location = New System.Drawing.Point(0, 3)
        Me.Frm.Name = "Frm"
        Me.Frm.RowCount = 2
        Me.Frm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Frm.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.Frm.Size = New System.Drawing.Size(459, 320)
        '
        'SftLyo
        '
        Me.SftLyo.ColumnCount = 1
        Me.SftLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SftLyo.Controls.Add(Me.SrcGrd, 0, 0)
        Me.SftLyo.Controls.Add(Me.SrcTin, 0, 1)
        Me.SftLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SftLyo.Location = New System.Drawing.Point(3, 16)
        Me.SftLyo.Name = "SftLyo"
        Me.SftLyo.RowCount = 3
        Me.SftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SftLyo.Size = New System.Drawing.Size(75, 71)
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TarCsv, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TarGrd, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TarTin, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(75, 71)
        '
        'TarCsv
        '
        Me.TarCsv.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TarCsv.AutoSize = True
        Me.TarCsv.Location = New System.Drawing.Point(3, 49)
        Me.TarCsv.Name = "TarCsv"
        Me.TarCsv.Size = New System.Drawing.Size(65, 17)
        Me.TarCsv.Text = "CSV File"
        '
        'SurConvert
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(459, 326)
        Me.Controls.Add(Me.Frm)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(475, 300)
        Me.Name = "SurConvert"
        Me.Padding = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Surface File Convert"
        Me.SrcFrm.ResumeLayout(False)
        Me.SrcLyo.ResumeLayout(False)
        Me.SrcLyo.PerformLayout()
        Me.TarFrm.ResumeLayout(False)
        Me.TarLyo.ResumeLayout(False)
        Me.TarLyo.PerformLayout()
        Me.TftFrm.ResumeLayout(False)
        Me.SftFrm.ResumeLayout(False)
        Me.SngLyo.ResumeLayout(False)
        Me.StaFrm.ResumeLayout(False)
        Me.SizFrm.ResumeLayout(False)
        Me.SizFrm.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.TabCon.ResumeLayout(False)
        Me.CnvSng.ResumeLayout(False)
        Me.CnvMul.ResumeLayout(False)
        Me.MulLyo.ResumeLayout(False)
        Me.MulLyo.PerformLayout()
        Me.MulPrf.ResumeLayout(False)
        Me.GrdLyo.ResumeLayout(False)
        Me.GrdLyo.PerformLayout()
        Me.PrcStr.ResumeLayout(False)
        Me.PrcStr.PerformLayout()
        Me.MulExf.ResumeLayout(False)
        Me.MulExf.PerformLayout()
        Me.ExpLyo.ResumeLayout(False)
        Me.ExpLyo.PerformLayout()
        Me.Frm.ResumeLayout(False)
        Me.SftLyo.ResumeLayout(False)
        Me.SftLyo.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents SrcFrm As System.Windows.Forms.GroupBox
    Public WithEvents SrcFil As System.Windows.Forms.TextBox
    Public WithEvents SrcSel As System.Windows.Forms.Button
    Public WithEvents TarFrm As System.Windows.Forms.GroupBox
    Public WithEvents TarFil As System.Windows.Forms.TextBox
    Public WithEvents TarSel As System.Windows.Forms.Button
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents TftFrm As System.Windows.Forms.GroupBox
    Public WithEvents TarGrd As System.Windows.Forms.RadioButton
    Public WithEvents TarTin As System.Windows.Forms.RadioButton
    Public WithEvents SftFrm As System.Windows.Forms.GroupBox
    Public WithEvents SrcGrd As System.Windows.Forms.RadioButton
    Public WithEvents SrcTin As System.Windows.Forms.RadioButton
    Friend WithEvents SngLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TarLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SrcLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TabCon As System.Windows.Forms.TabControl
    Friend WithEvents CnvSng As System.Windows.Forms.TabPage
    Friend WithEvents CnvMul As System.Windows.Forms.TabPage
    Friend WithEvents Frm As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents MulLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents MulPrf As System.Windows.Forms.GroupBox
    Friend WithEvents GrdLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents MulGrd As System.Windows.Forms.DataGridView
    Public WithEvents MulExf As System.Windows.Forms.GroupBox
    Friend WithEvents ExpLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents ExpFmt As System.Windows.Forms.ComboBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PrcStr As System.Windows.Forms.ToolStrip
    Friend WithEvents MulClr As System.Windows.Forms.ToolStripButton
    Friend WithEvents MulAdd As System.Windows.Forms.ToolStripButton
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OutFol As System.Windows.Forms.TextBox
    Public WithEvents MulSel As System.Windows.Forms.Button
    Friend WithEvents ColFil As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColPth As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents SizFrm As System.Windows.Forms.GroupBox
    Public WithEvents TarSiz As System.Windows.Forms.TextBox
    Public WithEvents StaFrm As System.Windows.Forms.GroupBox
    Public WithEvents StaLbl As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents TarCsv As System.Windows.Forms.RadioButton
    Friend WithEvents SftLyo As System.Windows.Forms.TableLayoutPanel

End Class
