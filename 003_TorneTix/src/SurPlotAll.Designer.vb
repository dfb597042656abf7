<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SurPlotAll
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
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.DrwFrm = New System.Windows.Forms.GroupBox()
        Me.DrwLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.DrwSdm = New System.Windows.Forms.RadioButton()
        Me.DrwPfm = New System.Windows.Forms.RadioButton()
        Me.DrwPgm = New System.Windows.Forms.RadioButton()
        Me.DrwFac = New System.Windows.Forms.RadioButton()
        Me.DrwPts = New System.Windows.Forms.RadioButton()
        Me.Accept = New System.Windows.Forms.Button()
        Me.FilFrm = New System.Windows.Forms.GroupBox()
        Me.FilLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FilLbl = New System.Windows.Forms.TextBox()
        Me.FilSel = New System.Windows.Forms.Button()
        Me.TypGrd = New System.Windows.Forms.RadioButton()
        Me.FilSys = New System.Windows.Forms.Button()
        Me.TypTin = New System.Windows.Forms.RadioButton()
        Me.SpcFrm = New System.Windows.Forms.GroupBox()
        Me.SpcLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ExtDrw = New System.Windows.Forms.Button()
        Me.ResGrd = New System.Windows.Forms.DataGridView()
        Me.ExtSho = New System.Windows.Forms.Button()
        Me.ExtZom = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.LimFrm = New System.Windows.Forms.GroupBox()
        Me.LimLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LimTyp = New System.Windows.Forms.ComboBox()
        Me.LimMax = New System.Windows.Forms.TextBox()
        Me.LimMin = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.ExaLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.VerExg = New System.Windows.Forms.ComboBox()
        Me.VerBas = New System.Windows.Forms.TextBox()
        Me.PltNul = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.PrjFrm = New System.Windows.Forms.GroupBox()
        Me.PrjLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SrcSel = New System.Windows.Forms.Button()
        Me.SrcLbl = New System.Windows.Forms.Label()
        Me.SrcTxt = New System.Windows.Forms.TextBox()
        Me.OptFrm = New System.Windows.Forms.GroupBox()
        Me.OptLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SysEvt = New System.Windows.Forms.CheckBox()
        Me.DrwExt = New System.Windows.Forms.CheckBox()
        Me.GrpRes = New System.Windows.Forms.CheckBox()
        Me.ZomRes = New System.Windows.Forms.CheckBox()
        Me.DrwInt = New System.Windows.Forms.CheckBox()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FldCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DrwFrm.SuspendLayout()
        Me.DrwLyo.SuspendLayout()
        Me.FilFrm.SuspendLayout()
        Me.FilLyo.SuspendLayout()
        Me.SpcFrm.SuspendLayout()
        Me.SpcLyo.SuspendLayout()
        Me.LimFrm.SuspendLayout()
        Me.LimLyo.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.ExaLyo.SuspendLayout()
        Me.PrjFrm.SuspendLayout()
        Me.PrjLyo.SuspendLayout()
        Me.OptFrm.SuspendLayout()
        Me.OptLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'DrwFrm
        '
        Me.DrwFrm.AutoSize = True
        Me.DrwFrm.Controls.Add(Me.DrwLyo)
        Me.DrwFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DrwFrm.Location = New System.Drawing.Point(183, 118)
        Me.DrwFrm.Name = "DrwFrm"
        Me.DrwFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.DrwFrm.Size = New System.Drawing.Size(123, 114)
        Me.DrwFrm.Text = "Draw As"
        '
        'DrwLyo
        '
        Me.DrwLyo.AutoSize = True
        Me.DrwLyo.ColumnCount = 1
        Me.DrwLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.DrwLyo.Controls.Add(Me.DrwSdm, 0, 4)
        Me.DrwLyo.Controls.Add(Me.DrwPfm, 0, 3)
        Me.DrwLyo.Controls.Add(Me.DrwPgm, 0, 2)
        Me.DrwLyo.Controls.Add(Me.DrwFac, 0, 1)
        Me.DrwLyo.Controls.Add(Me.DrwPts, 0, 0)
        Me.DrwLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DrwLyo.Location = New System.Drawing.Point(6, 19)
        Me.DrwLyo.Name = "DrwLyo"
        Me.DrwLyo.RowCount = 5
        Me.DrwLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DrwLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DrwLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DrwLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DrwLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.DrwLyo.Size = New System.Drawing.Size(111, 89)
        '
        'DrwSdm
        '
        Me.DrwSdm.AutoSize = True
        Me.DrwSdm.Enabled = False
        Me.DrwSdm.Location = New System.Drawing.Point(3, 69)
        Me.DrwSdm.Margin = New System.Windows.Forms.Padding(3, 0, 0, 1)
        Me.DrwSdm.Name = "DrwSdm"
        Me.DrwSdm.Size = New System.Drawing.Size(108, 17)
        Me.DrwSdm.Text = "Subdivision Mesh"
        '
        'DrwPfm
        '
        Me.DrwPfm.AutoSize = True
        Me.DrwPfm.Enabled = False
        Me.DrwPfm.Location = New System.Drawing.Point(3, 52)
        Me.DrwPfm.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.DrwPfm.Name = "DrwPfm"
        Me.DrwPfm.Size = New System.Drawing.Size(95, 17)
        Me.DrwPfm.Text = "Polyface Mesh"
        '
        'DrwPgm
        '
        Me.DrwPgm.AutoSize = True
        Me.DrwPgm.Enabled = False
        Me.DrwPgm.Location = New System.Drawing.Point(3, 35)
        Me.DrwPgm.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.DrwPgm.Name = "DrwPgm"
        Me.DrwPgm.Size = New System.Drawing.Size(92, 17)
        Me.DrwPgm.Text = "Polygon Mesh"
        '
        'DrwFac
        '
        Me.DrwFac.AutoSize = True
        Me.DrwFac.Checked = True
        Me.DrwFac.Location = New System.Drawing.Point(3, 18)
        Me.DrwFac.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.DrwFac.Name = "DrwFac"
        Me.DrwFac.Size = New System.Drawing.Size(71, 17)
        Me.DrwFac.Text = "3D Faces"
        '
        'DrwPts
        '
        Me.DrwPts.AutoSize = True
        Me.DrwPts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DrwPts.Location = New System.Drawing.Point(3, 1)
        Me.DrwPts.Margin = New System.Windows.Forms.Padding(3, 1, 3, 0)
        Me.DrwPts.Name = "DrwPts"
        Me.DrwPts.Size = New System.Drawing.Size(105, 17)
        Me.DrwPts.Text = "3D Points"
        '
        'Accept
        '
        Me.Accept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.Enabled = False
        Me.Accept.Location = New System.Drawing.Point(3, 0)
        Me.Accept.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(73, 27)
        Me.Accept.Text = "OK"
        '
        'FilFrm
        '
        Me.FrmLyo.SetColumnSpan(Me.FilFrm, 3)
        Me.FilFrm.Controls.Add(Me.FilLyo)
        Me.FilFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilFrm.Location = New System.Drawing.Point(3, 3)
        Me.FilFrm.Name = "FilFrm"
        Me.FilFrm.Size = New System.Drawing.Size(432, 109)
        Me.FilFrm.Text = "Process File"
        '
        'FilLyo
        '
        Me.FilLyo.ColumnCount = 3
        Me.FilLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FilLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FilLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FilLyo.Controls.Add(Me.FilLbl, 0, 0)
        Me.FilLyo.Controls.Add(Me.FilSel, 2, 0)
        Me.FilLyo.Controls.Add(Me.TypGrd, 0, 2)
        Me.FilLyo.Controls.Add(Me.FilSys, 2, 1)
        Me.FilLyo.Controls.Add(Me.TypTin, 1, 2)
        Me.FilLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilLyo.Location = New System.Drawing.Point(3, 16)
        Me.FilLyo.Name = "FilLyo"
        Me.FilLyo.RowCount = 3
        Me.FilLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FilLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FilLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FilLyo.Size = New System.Drawing.Size(426, 90)
        '
        'FilLbl
        '
        Me.FilLbl.AcceptsReturn = True
        Me.FilLbl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilLbl.BackColor = System.Drawing.SystemColors.Window
        Me.FilLyo.SetColumnSpan(Me.FilLbl, 2)
        Me.FilLbl.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FilLbl.Location = New System.Drawing.Point(3, 3)
        Me.FilLbl.MaxLength = 0
        Me.FilLbl.Multiline = True
        Me.FilLbl.Name = "FilLbl"
        Me.FilLbl.ReadOnly = True
        Me.FilLyo.SetRowSpan(Me.FilLbl, 2)
        Me.FilLbl.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.FilLbl.Size = New System.Drawing.Size(376, 60)
        '
        'FilSel
        '
        Me.FilSel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilSel.Location = New System.Drawing.Point(382, 0)
        Me.FilSel.Margin = New System.Windows.Forms.Padding(0)
        Me.FilSel.Name = "FilSel"
        Me.FilSel.Size = New System.Drawing.Size(44, 33)
        Me.FilSel.Text = "Load"
        '
        'TypGrd
        '
        Me.TypGrd.AutoCheck = False
        Me.TypGrd.AutoSize = True
        Me.TypGrd.Location = New System.Drawing.Point(3, 69)
        Me.TypGrd.Name = "TypGrd"
        Me.TypGrd.Size = New System.Drawing.Size(105, 17)
        Me.TypGrd.Text = "Rectangular Grid"
        '
        'FilSys
        '
        Me.FilSys.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilSys.Location = New System.Drawing.Point(382, 33)
        Me.FilSys.Margin = New System.Windows.Forms.Padding(0)
        Me.FilSys.Name = "FilSys"
        Me.FilSys.Size = New System.Drawing.Size(44, 33)
        Me.FilSys.Text = "Info"
        '
        'TypTin
        '
        Me.TypTin.AutoCheck = False
        Me.TypTin.AutoSize = True
        Me.TypTin.Location = New System.Drawing.Point(114, 69)
        Me.TypTin.Name = "TypTin"
        Me.TypTin.Size = New System.Drawing.Size(168, 17)
        Me.TypTin.Text = "Triangulated Irregular Network"
        '
        'SpcFrm
        '
        Me.SpcFrm.AutoSize = True
        Me.SpcFrm.Controls.Add(Me.SpcLyo)
        Me.SpcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SpcFrm.Location = New System.Drawing.Point(3, 118)
        Me.SpcFrm.Name = "SpcFrm"
        Me.SpcFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.FrmLyo.SetRowSpan(Me.SpcFrm, 4)
        Me.SpcFrm.Size = New System.Drawing.Size(174, 362)
        Me.SpcFrm.Text = "Specifications"
        '
        'SpcLyo
        '
        Me.SpcLyo.ColumnCount = 3
        Me.SpcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.SpcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.SpcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.SpcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.SpcLyo.Controls.Add(Me.ExtDrw, 0, 1)
        Me.SpcLyo.Controls.Add(Me.ResGrd, 0, 0)
        Me.SpcLyo.Controls.Add(Me.ExtSho, 1, 1)
        Me.SpcLyo.Controls.Add(Me.ExtZom, 2, 1)
        Me.SpcLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SpcLyo.Location = New System.Drawing.Point(6, 19)
        Me.SpcLyo.Name = "SpcLyo"
        Me.SpcLyo.RowCount = 2
        Me.SpcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SpcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SpcLyo.Size = New System.Drawing.Size(162, 337)
        '
        'ExtDrw
        '
        Me.ExtDrw.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExtDrw.Enabled = False
        Me.ExtDrw.Location = New System.Drawing.Point(2, 311)
        Me.ExtDrw.Margin = New System.Windows.Forms.Padding(2, 2, 0, 2)
        Me.ExtDrw.Name = "ExtDrw"
        Me.ExtDrw.Size = New System.Drawing.Size(52, 24)
        Me.ExtDrw.Text = "Draw"
        '
        'ResGrd
        '
        Me.ResGrd.AllowUserToAddRows = False
        Me.ResGrd.AllowUserToDeleteRows = False
        Me.ResGrd.AllowUserToResizeColumns = False
        Me.ResGrd.AllowUserToResizeRows = False
        Me.ResGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ResGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.ResGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ResGrd.ColumnHeadersVisible = False
        Me.ResGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FldCol, Me.ValCol})
        Me.SpcLyo.SetColumnSpan(Me.ResGrd, 3)
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ResGrd.DefaultCellStyle = DataGridViewCellStyle8
        Me.ResGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResGrd.Location = New System.Drawing.Point(3, 3)
        Me.ResGrd.Name = "ResGrd"
        Me.ResGrd.RowHeadersVisible = False
        Me.ResGrd.RowTemplate.Height = 18
        Me.ResGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ResGrd.Size = New System.Drawing.Size(156, 303)
        '
        'ExtSho
        '
        Me.ExtSho.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExtSho.Enabled = False
        Me.ExtSho.Location = New System.Drawing.Point(54, 311)
        Me.ExtSho.Margin = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.ExtSho.Name = "ExtSho"
        Me.ExtSho.Size = New System.Drawing.Size(54, 24)
        Me.ExtSho.Text = "Show"
        '
        'ExtZom
        '
        Me.ExtZom.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExtZom.Enabled = False
        Me.ExtZom.Location = New System.Drawing.Point(108, 311)
        Me.ExtZom.Margin = New System.Windows.Forms.Padding(0, 2, 2, 2)
        Me.ExtZom.Name = "ExtZom"
        Me.ExtZom.Size = New System.Drawing.Size(52, 24)
        Me.ExtZom.Text = "Zoom"
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.Location = New System.Drawing.Point(161, 0)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(70, 27)
        Me.ShoHlp.Text = "Help ..."
        '
        'LimFrm
        '
        Me.LimFrm.AutoSize = True
        Me.FrmLyo.SetColumnSpan(Me.LimFrm, 2)
        Me.LimFrm.Controls.Add(Me.LimLyo)
        Me.LimFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LimFrm.Location = New System.Drawing.Point(183, 238)
        Me.LimFrm.Name = "LimFrm"
        Me.LimFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.LimFrm.Size = New System.Drawing.Size(252, 78)
        Me.LimFrm.Text = "Limits"
        '
        'LimLyo
        '
        Me.LimLyo.AutoSize = True
        Me.LimLyo.ColumnCount = 3
        Me.LimLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.LimLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.LimLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.LimLyo.Controls.Add(Me.LimTyp, 1, 0)
        Me.LimLyo.Controls.Add(Me.LimMax, 2, 1)
        Me.LimLyo.Controls.Add(Me.LimMin, 1, 1)
        Me.LimLyo.Controls.Add(Me.Label16, 0, 0)
        Me.LimLyo.Controls.Add(Me.Label17, 0, 1)
        Me.LimLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LimLyo.Location = New System.Drawing.Point(6, 19)
        Me.LimLyo.Name = "LimLyo"
        Me.LimLyo.RowCount = 2
        Me.LimLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LimLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LimLyo.Size = New System.Drawing.Size(240, 53)
        '
        'LimTyp
        '
        Me.LimTyp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LimTyp.BackColor = System.Drawing.SystemColors.Window
        Me.LimLyo.SetColumnSpan(Me.LimTyp, 2)
        Me.LimTyp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LimTyp.Location = New System.Drawing.Point(63, 3)
        Me.LimTyp.Name = "LimTyp"
        Me.LimTyp.Size = New System.Drawing.Size(174, 21)
        '
        'LimMax
        '
        Me.LimMax.AcceptsReturn = True
        Me.LimMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LimMax.BackColor = System.Drawing.SystemColors.Window
        Me.LimMax.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.LimMax.Location = New System.Drawing.Point(153, 30)
        Me.LimMax.MaxLength = 0
        Me.LimMax.Name = "LimMax"
        Me.LimMax.Size = New System.Drawing.Size(84, 20)
        '
        'LimMin
        '
        Me.LimMin.AcceptsReturn = True
        Me.LimMin.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LimMin.BackColor = System.Drawing.SystemColors.Window
        Me.LimMin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.LimMin.Location = New System.Drawing.Point(63, 30)
        Me.LimMin.MaxLength = 0
        Me.LimMin.Name = "LimMin"
        Me.LimMin.Size = New System.Drawing.Size(84, 20)
        '
        'Label16
        '
        Me.Label16.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(13, 7)
        Me.Label16.Margin = New System.Windows.Forms.Padding(0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(47, 13)
        Me.Label16.Text = "Limit To:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label17
        '
        Me.Label17.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(6, 33)
        Me.Label17.Margin = New System.Windows.Forms.Padding(0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(54, 13)
        Me.Label17.Text = "Elevation:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Frame3
        '
        Me.Frame3.AutoSize = True
        Me.FrmLyo.SetColumnSpan(Me.Frame3, 2)
        Me.Frame3.Controls.Add(Me.ExaLyo)
        Me.Frame3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Frame3.Location = New System.Drawing.Point(183, 322)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(6)
        Me.Frame3.Size = New System.Drawing.Size(252, 101)
        Me.Frame3.Text = "Exaggeration"
        '
        'ExaLyo
        '
        Me.ExaLyo.AutoSize = True
        Me.ExaLyo.ColumnCount = 2
        Me.ExaLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.ExaLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ExaLyo.Controls.Add(Me.VerExg, 1, 0)
        Me.ExaLyo.Controls.Add(Me.VerBas, 1, 1)
        Me.ExaLyo.Controls.Add(Me.PltNul, 1, 2)
        Me.ExaLyo.Controls.Add(Me.Label12, 0, 0)
        Me.ExaLyo.Controls.Add(Me.Label21, 0, 1)
        Me.ExaLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExaLyo.Location = New System.Drawing.Point(6, 19)
        Me.ExaLyo.Name = "ExaLyo"
        Me.ExaLyo.RowCount = 3
        Me.ExaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ExaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ExaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ExaLyo.Size = New System.Drawing.Size(240, 76)
        '
        'VerExg
        '
        Me.VerExg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VerExg.BackColor = System.Drawing.SystemColors.Window
        Me.VerExg.Location = New System.Drawing.Point(63, 3)
        Me.VerExg.Name = "VerExg"
        Me.VerExg.Size = New System.Drawing.Size(174, 21)
        Me.VerExg.Text = "1.0"
        '
        'VerBas
        '
        Me.VerBas.AcceptsReturn = True
        Me.VerBas.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VerBas.BackColor = System.Drawing.SystemColors.Window
        Me.VerBas.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VerBas.Location = New System.Drawing.Point(63, 30)
        Me.VerBas.MaxLength = 0
        Me.VerBas.Name = "VerBas"
        Me.VerBas.Size = New System.Drawing.Size(174, 20)
        Me.VerBas.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PltNul
        '
        Me.PltNul.AutoSize = True
        Me.PltNul.Location = New System.Drawing.Point(63, 56)
        Me.PltNul.Name = "PltNul"
        Me.PltNul.Size = New System.Drawing.Size(109, 17)
        Me.PltNul.Text = "Plot Nulls at Base"
        '
        'Label12
        '
        Me.Label12.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(23, 7)
        Me.Label12.Margin = New System.Windows.Forms.Padding(0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(37, 13)
        Me.Label12.Text = "Scale:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label21
        '
        Me.Label21.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(26, 33)
        Me.Label21.Margin = New System.Windows.Forms.Padding(0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(34, 13)
        Me.Label21.Text = "Base:"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PrjFrm
        '
        Me.PrjFrm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrjFrm.AutoSize = True
        Me.FrmLyo.SetColumnSpan(Me.PrjFrm, 2)
        Me.PrjFrm.Controls.Add(Me.PrjLyo)
        Me.PrjFrm.Location = New System.Drawing.Point(183, 429)
        Me.PrjFrm.Name = "PrjFrm"
        Me.PrjFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.PrjFrm.Size = New System.Drawing.Size(252, 51)
        Me.PrjFrm.Text = "Projection"
        '
        'PrjLyo
        '
        Me.PrjLyo.AutoSize = True
        Me.PrjLyo.ColumnCount = 3
        Me.PrjLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.PrjLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrjLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrjLyo.Controls.Add(Me.SrcSel, 2, 0)
        Me.PrjLyo.Controls.Add(Me.SrcLbl, 0, 0)
        Me.PrjLyo.Controls.Add(Me.SrcTxt, 1, 0)
        Me.PrjLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrjLyo.Location = New System.Drawing.Point(6, 19)
        Me.PrjLyo.Name = "PrjLyo"
        Me.PrjLyo.RowCount = 1
        Me.PrjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.PrjLyo.Size = New System.Drawing.Size(240, 26)
        '
        'SrcSel
        '
        Me.SrcSel.Location = New System.Drawing.Point(213, 3)
        Me.SrcSel.Name = "SrcSel"
        Me.SrcSel.Size = New System.Drawing.Size(24, 20)
        Me.SrcSel.Text = "..."
        '
        'SrcLbl
        '
        Me.SrcLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SrcLbl.AutoSize = True
        Me.SrcLbl.Location = New System.Drawing.Point(16, 6)
        Me.SrcLbl.Margin = New System.Windows.Forms.Padding(0)
        Me.SrcLbl.Name = "SrcLbl"
        Me.SrcLbl.Size = New System.Drawing.Size(44, 13)
        Me.SrcLbl.Text = "Source:"
        Me.SrcLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SrcTxt
        '
        Me.SrcTxt.AcceptsReturn = True
        Me.SrcTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SrcTxt.BackColor = System.Drawing.SystemColors.Window
        Me.SrcTxt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SrcTxt.Location = New System.Drawing.Point(63, 3)
        Me.SrcTxt.MaxLength = 0
        Me.SrcTxt.Name = "SrcTxt"
        Me.SrcTxt.Size = New System.Drawing.Size(144, 20)
        Me.SrcTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OptFrm
        '
        Me.OptFrm.AutoSize = True
        Me.OptFrm.Controls.Add(Me.OptLyo)
        Me.OptFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptFrm.Location = New System.Drawing.Point(312, 118)
        Me.OptFrm.Name = "OptFrm"
        Me.OptFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.OptFrm.Size = New System.Drawing.Size(123, 114)
        Me.OptFrm.Text = "Options"
        '
        'OptLyo
        '
        Me.OptLyo.AutoSize = True
        Me.OptLyo.ColumnCount = 1
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.Controls.Add(Me.SysEvt, 0, 4)
        Me.OptLyo.Controls.Add(Me.DrwExt, 0, 1)
        Me.OptLyo.Controls.Add(Me.GrpRes, 0, 3)
        Me.OptLyo.Controls.Add(Me.ZomRes, 0, 2)
        Me.OptLyo.Controls.Add(Me.DrwInt, 0, 0)
        Me.OptLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptLyo.Location = New System.Drawing.Point(6, 19)
        Me.OptLyo.Name = "OptLyo"
        Me.OptLyo.RowCount = 5
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.OptLyo.Size = New System.Drawing.Size(111, 89)
        '
        'SysEvt
        '
        Me.SysEvt.AutoSize = True
        Me.SysEvt.Checked = True
        Me.SysEvt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SysEvt.Location = New System.Drawing.Point(3, 69)
        Me.SysEvt.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.SysEvt.Name = "SysEvt"
        Me.SysEvt.Size = New System.Drawing.Size(96, 17)
        Me.SysEvt.Text = "System Events"
        '
        'DrwExt
        '
        Me.DrwExt.AutoSize = True
        Me.DrwExt.Checked = True
        Me.DrwExt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DrwExt.Location = New System.Drawing.Point(3, 18)
        Me.DrwExt.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.DrwExt.Name = "DrwExt"
        Me.DrwExt.Size = New System.Drawing.Size(85, 17)
        Me.DrwExt.Text = "Draw Border"
        '
        'GrpRes
        '
        Me.GrpRes.AutoSize = True
        Me.GrpRes.Checked = True
        Me.GrpRes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.GrpRes.Location = New System.Drawing.Point(3, 52)
        Me.GrpRes.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.GrpRes.Name = "GrpRes"
        Me.GrpRes.Size = New System.Drawing.Size(93, 17)
        Me.GrpRes.Text = "Group Results"
        '
        'ZomRes
        '
        Me.ZomRes.AutoSize = True
        Me.ZomRes.Checked = True
        Me.ZomRes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ZomRes.Location = New System.Drawing.Point(3, 35)
        Me.ZomRes.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.ZomRes.Name = "ZomRes"
        Me.ZomRes.Size = New System.Drawing.Size(91, 17)
        Me.ZomRes.Text = "Zoom Results"
        '
        'DrwInt
        '
        Me.DrwInt.AutoSize = True
        Me.DrwInt.Checked = True
        Me.DrwInt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DrwInt.Location = New System.Drawing.Point(3, 1)
        Me.DrwInt.Margin = New System.Windows.Forms.Padding(3, 1, 0, 0)
        Me.DrwInt.Name = "DrwInt"
        Me.DrwInt.Size = New System.Drawing.Size(86, 17)
        Me.DrwInt.Text = "Draw Interior"
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(82, 0)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(73, 27)
        Me.Cancel.Text = "Cancel"
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLyo.ColumnCount = 3
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 3)
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 76.0!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(102, 486)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(234, 27)
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 3
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 5)
        Me.FrmLyo.Controls.Add(Me.LimFrm, 1, 2)
        Me.FrmLyo.Controls.Add(Me.FilFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.DrwFrm, 1, 1)
        Me.FrmLyo.Controls.Add(Me.PrjFrm, 1, 4)
        Me.FrmLyo.Controls.Add(Me.SpcFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.Frame3, 1, 3)
        Me.FrmLyo.Controls.Add(Me.OptFrm, 2, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 6
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(438, 516)
        '
        'FldCol
        '
        Me.FldCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.FldCol.DefaultCellStyle = DataGridViewCellStyle9
        Me.FldCol.HeaderText = "Field"
        Me.FldCol.Name = "FldCol"
        Me.FldCol.ReadOnly = True
        Me.FldCol.Width = 5
        '
        'ValCol
        '
        Me.ValCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ValCol.HeaderText = "Value"
        Me.ValCol.Name = "ValCol"
        Me.ValCol.ReadOnly = True
        '
        'SurPlotAll
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(444, 522)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SurPlotAll"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Surface Plot"
        Me.DrwFrm.ResumeLayout(False)
        Me.DrwFrm.PerformLayout()
        Me.DrwLyo.ResumeLayout(False)
        Me.DrwLyo.PerformLayout()
        Me.FilFrm.ResumeLayout(False)
        Me.FilLyo.ResumeLayout(False)
        Me.FilLyo.PerformLayout()
        Me.SpcFrm.ResumeLayout(False)
        Me.SpcLyo.ResumeLayout(False)
        Me.LimFrm.ResumeLayout(False)
        Me.LimFrm.PerformLayout()
        Me.LimLyo.ResumeLayout(False)
        Me.LimLyo.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.ExaLyo.ResumeLayout(False)
        Me.ExaLyo.PerformLayout()
        Me.PrjFrm.ResumeLayout(False)
        Me.PrjFrm.PerformLayout()
        Me.PrjLyo.ResumeLayout(False)
        Me.PrjLyo.PerformLayout()
        Me.OptFrm.ResumeLayout(False)
        Me.OptFrm.PerformLayout()
        Me.OptLyo.ResumeLayout(False)
        Me.OptLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents DrwFrm As System.Windows.Forms.GroupBox
    Public WithEvents DrwPts As System.Windows.Forms.RadioButton
    Public WithEvents DrwFac As System.Windows.Forms.RadioButton
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents FilFrm As System.Windows.Forms.GroupBox
    Public WithEvents FilSel As System.Windows.Forms.Button
    Public WithEvents FilLbl As System.Windows.Forms.TextBox
    Public WithEvents FilSys As System.Windows.Forms.Button
    Public WithEvents TypGrd As System.Windows.Forms.RadioButton
    Public WithEvents TypTin As System.Windows.Forms.RadioButton
    Public WithEvents SpcFrm As System.Windows.Forms.GroupBox
    Public WithEvents ExtZom As System.Windows.Forms.Button
    Public WithEvents ExtSho As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents LimFrm As System.Windows.Forms.GroupBox
    Public WithEvents LimTyp As System.Windows.Forms.ComboBox
    Public WithEvents LimMin As System.Windows.Forms.TextBox
    Public WithEvents LimMax As System.Windows.Forms.TextBox
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents VerBas As System.Windows.Forms.TextBox
    Public WithEvents VerExg As System.Windows.Forms.ComboBox
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents PrjFrm As System.Windows.Forms.GroupBox
    Public WithEvents SrcTxt As System.Windows.Forms.TextBox
    Public WithEvents SrcSel As System.Windows.Forms.Button
    Public WithEvents SrcLbl As System.Windows.Forms.Label
    Public WithEvents OptFrm As System.Windows.Forms.GroupBox
    Public WithEvents ZomRes As System.Windows.Forms.CheckBox
    Public WithEvents GrpRes As System.Windows.Forms.CheckBox
    Public WithEvents DrwExt As System.Windows.Forms.CheckBox
    Public WithEvents DrwInt As System.Windows.Forms.CheckBox
    Public WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ResGrd As System.Windows.Forms.DataGridView
    Public WithEvents PltNul As System.Windows.Forms.CheckBox
    Friend WithEvents FilLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LimLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrjLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SpcLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ExaLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OptLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DrwLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents DrwPfm As System.Windows.Forms.RadioButton
    Public WithEvents DrwPgm As System.Windows.Forms.RadioButton
    Public WithEvents ExtDrw As System.Windows.Forms.Button
    Public WithEvents DrwSdm As System.Windows.Forms.RadioButton
    Public WithEvents SysEvt As System.Windows.Forms.CheckBox
    Friend WithEvents FldCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ValCol As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
