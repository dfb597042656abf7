<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParManager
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
        Dim dataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParManager))
        Dim dataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.PreLbl = New System.Windows.Forms.Label()
        Me.PlnPre = New System.Windows.Forms.TextBox()
        Me.StaLbl = New System.Windows.Forms.Label()
        Me.PlnBeg = New System.Windows.Forms.TextBox()
        Me.PlnLbl = New System.Windows.Forms.CheckBox()
        Me.PlnPad = New System.Windows.Forms.CheckBox()
        Me.PlnSel = New System.Windows.Forms.Button()
        Me.PlnRes = New System.Windows.Forms.Label()
        Me.PlnFrm = New System.Windows.Forms.GroupBox()
        Me.PlnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PlnPrc = New System.Windows.Forms.Button()
        Me.PlnNum = New System.Windows.Forms.RadioButton()
        Me.PlnTxt = New System.Windows.Forms.RadioButton()
        Me.OptFrm = New System.Windows.Forms.GroupBox()
        Me.OptLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ParCre = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.ParDel = New System.Windows.Forms.Button()
        Me.PtrAdd = New System.Windows.Forms.Button()
        Me.ParRen = New System.Windows.Forms.Button()
        Me.ObjRem = New System.Windows.Forms.Button()
        Me.ParAud = New System.Windows.Forms.Button()
        Me.ObjAdd = New System.Windows.Forms.Button()
        Me.ParSho = New System.Windows.Forms.Button()
        Me.ParFrm = New System.Windows.Forms.GroupBox()
        Me.ParGrd = New System.Windows.Forms.DataGridView()
        Me.ParNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParObj = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParDes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParBar = New System.Windows.Forms.ToolStrip()
        Me.SelAll = New System.Windows.Forms.ToolStripButton()
        Me.SelNon = New System.Windows.Forms.ToolStripButton()
        Me.SelEmp = New System.Windows.Forms.ToolStripButton()
        Me.RgtLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrpFrm = New System.Windows.Forms.GroupBox()
        Me.PrpGrd = New System.Windows.Forms.DataGridView()
        Me.FldCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrpBar = New System.Windows.Forms.ToolStrip()
        Me.PrpSav = New System.Windows.Forms.ToolStripButton()
        Me.PrpOne = New System.Windows.Forms.ToolStripSeparator()
        Me.PrpAdd = New System.Windows.Forms.ToolStripButton()
        Me.PrpDel = New System.Windows.Forms.ToolStripButton()
        Me.PrpSrt = New System.Windows.Forms.ToolStripButton()
        Me.PrpTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.PrpCpy = New System.Windows.Forms.ToolStripButton()
        Me.PrpFil = New System.Windows.Forms.ToolStripButton()
        Me.HorSpl = New System.Windows.Forms.SplitContainer()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PlnFrm.SuspendLayout()
        Me.PlnLyo.SuspendLayout()
        Me.OptFrm.SuspendLayout()
        Me.OptLyo.SuspendLayout()
        Me.ParFrm.SuspendLayout()
        Me.ParBar.SuspendLayout()
        Me.RgtLyo.SuspendLayout()
        Me.PrpFrm.SuspendLayout()
        Me.PrpBar.SuspendLayout()
        Me.HorSpl.Panel1.SuspendLayout()
        Me.HorSpl.Panel2.SuspendLayout()
        Me.HorSpl.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'PreLbl
        '
        Me.PreLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.PreLbl.AutoSize = True
        Me.PreLbl.Location = New System.Drawing.Point(1, 33)
        Me.PreLbl.Margin = New System.Windows.Forms.Padding(1)
        Me.PreLbl.Name = "PreLbl"
        Me.PreLbl.Size = New System.Drawing.Size(36, 13)
        Me.PreLbl.Text = "Prefix:"
        Me.PreLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PlnPre
        '
        Me.PlnPre.AcceptsReturn = True
        Me.PlnPre.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PlnPre.BackColor = System.Drawing.SystemColors.Window
        Me.PlnPre.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PlnPre.Location = New System.Drawing.Point(41, 30)
        Me.PlnPre.MaxLength = 0
        Me.PlnPre.Name = "PlnPre"
        Me.PlnPre.Size = New System.Drawing.Size(92, 20)
        '
        'StaLbl
        '
        Me.StaLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.StaLbl.AutoSize = True
        Me.StaLbl.Location = New System.Drawing.Point(5, 82)
        Me.StaLbl.Margin = New System.Windows.Forms.Padding(1)
        Me.StaLbl.Name = "StaLbl"
        Me.StaLbl.Size = New System.Drawing.Size(32, 13)
        Me.StaLbl.Text = "Start:"
        Me.StaLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PlnBeg
        '
        Me.PlnBeg.AcceptsReturn = True
        Me.PlnBeg.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PlnBeg.BackColor = System.Drawing.SystemColors.Window
        Me.PlnBeg.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PlnBeg.Location = New System.Drawing.Point(41, 79)
        Me.PlnBeg.MaxLength = 0
        Me.PlnBeg.Name = "PlnBeg"
        Me.PlnBeg.Size = New System.Drawing.Size(92, 20)
        Me.PlnBeg.Text = "1"
        '
        'PlnLbl
        '
        Me.PlnLbl.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PlnLbl.AutoSize = True
        Me.PlnLbl.Checked = True
        Me.PlnLbl.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PlnLbl.Location = New System.Drawing.Point(39, 123)
        Me.PlnLbl.Margin = New System.Windows.Forms.Padding(1, 2, 0, 0)
        Me.PlnLbl.Name = "PlnLbl"
        Me.PlnLbl.Size = New System.Drawing.Size(79, 17)
        Me.PlnLbl.Text = "Add Labels"
        '
        'PlnPad
        '
        Me.PlnPad.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PlnPad.AutoSize = True
        Me.PlnPad.Checked = True
        Me.PlnPad.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PlnPad.Location = New System.Drawing.Point(39, 104)
        Me.PlnPad.Margin = New System.Windows.Forms.Padding(1, 2, 0, 0)
        Me.PlnPad.Name = "PlnPad"
        Me.PlnPad.Size = New System.Drawing.Size(75, 17)
        Me.PlnPad.Text = "Pad Zeros"
        '
        'PlnSel
        '
        Me.PlnSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PlnSel.Location = New System.Drawing.Point(3, 3)
        Me.PlnSel.Name = "PlnSel"
        Me.PlnSel.Size = New System.Drawing.Size(32, 21)
        Me.PlnSel.Text = "<"
        '
        'PlnRes
        '
        Me.PlnRes.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PlnRes.AutoSize = True
        Me.PlnRes.Location = New System.Drawing.Point(39, 7)
        Me.PlnRes.Margin = New System.Windows.Forms.Padding(1, 0, 3, 0)
        Me.PlnRes.Name = "PlnRes"
        Me.PlnRes.Size = New System.Drawing.Size(64, 13)
        Me.PlnRes.Text = "(0) Selected"
        Me.PlnRes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PlnFrm
        '
        Me.PlnFrm.AutoSize = True
        Me.PlnFrm.Controls.Add(Me.PlnLyo)
        Me.PlnFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlnFrm.Location = New System.Drawing.Point(3, 271)
        Me.PlnFrm.Name = "PlnFrm"
        Me.PlnFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.PlnFrm.Size = New System.Drawing.Size(148, 223)
        Me.PlnFrm.Text = "Add Polylines"
        '
        'PlnLyo
        '
        Me.PlnLyo.AutoSize = True
        Me.PlnLyo.ColumnCount = 2
        Me.PlnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PlnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PlnLyo.Controls.Add(Me.PlnSel, 0, 0)
        Me.PlnLyo.Controls.Add(Me.PlnPrc, 0, 7)
        Me.PlnLyo.Controls.Add(Me.PlnRes, 1, 0)
        Me.PlnLyo.Controls.Add(Me.PlnBeg, 1, 3)
        Me.PlnLyo.Controls.Add(Me.StaLbl, 0, 3)
        Me.PlnLyo.Controls.Add(Me.PreLbl, 0, 1)
        Me.PlnLyo.Controls.Add(Me.PlnPre, 1, 1)
        Me.PlnLyo.Controls.Add(Me.PlnNum, 0, 2)
        Me.PlnLyo.Controls.Add(Me.PlnTxt, 0, 6)
        Me.PlnLyo.Controls.Add(Me.PlnPad, 1, 4)
        Me.PlnLyo.Controls.Add(Me.PlnLbl, 1, 5)
        Me.PlnLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlnLyo.Location = New System.Drawing.Point(6, 19)
        Me.PlnLyo.Name = "PlnLyo"
        Me.PlnLyo.RowCount = 8
        Me.PlnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PlnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PlnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PlnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PlnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PlnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PlnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PlnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PlnLyo.Size = New System.Drawing.Size(136, 198)
        '
        'PlnPrc
        '
        Me.PlnPrc.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PlnPrc.AutoSize = True
        Me.PlnLyo.SetColumnSpan(Me.PlnPrc, 2)
        Me.PlnPrc.Location = New System.Drawing.Point(3, 166)
        Me.PlnPrc.Name = "PlnPrc"
        Me.PlnPrc.Size = New System.Drawing.Size(130, 29)
        Me.PlnPrc.Text = "Process"
        '
        'PlnNum
        '
        Me.PlnNum.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PlnNum.AutoSize = True
        Me.PlnNum.Checked = True
        Me.PlnLyo.SetColumnSpan(Me.PlnNum, 2)
        Me.PlnNum.Location = New System.Drawing.Point(3, 56)
        Me.PlnNum.Name = "PlnNum"
        Me.PlnNum.Size = New System.Drawing.Size(87, 17)
        Me.PlnNum.Text = "Auto Number"
        '
        'PlnTxt
        '
        Me.PlnTxt.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PlnTxt.AutoSize = True
        Me.PlnLyo.SetColumnSpan(Me.PlnTxt, 2)
        Me.PlnTxt.Location = New System.Drawing.Point(3, 143)
        Me.PlnTxt.Name = "PlnTxt"
        Me.PlnTxt.Size = New System.Drawing.Size(90, 17)
        Me.PlnTxt.Text = "Contains Text"
        '
        'OptFrm
        '
        Me.OptFrm.AutoSize = True
        Me.OptFrm.Controls.Add(Me.OptLyo)
        Me.OptFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptFrm.Location = New System.Drawing.Point(3, 3)
        Me.OptFrm.Name = "OptFrm"
        Me.OptFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.OptFrm.Size = New System.Drawing.Size(148, 262)
        Me.OptFrm.Text = "Options"
        '
        'OptLyo
        '
        Me.OptLyo.AutoSize = True
        Me.OptLyo.ColumnCount = 1
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OptLyo.Controls.Add(Me.ParCre, 0, 0)
        Me.OptLyo.Controls.Add(Me.ShoHlp, 0, 8)
        Me.OptLyo.Controls.Add(Me.ParDel, 0, 1)
        Me.OptLyo.Controls.Add(Me.PtrAdd, 0, 7)
        Me.OptLyo.Controls.Add(Me.ParRen, 0, 2)
        Me.OptLyo.Controls.Add(Me.ObjRem, 0, 6)
        Me.OptLyo.Controls.Add(Me.ParAud, 0, 3)
        Me.OptLyo.Controls.Add(Me.ObjAdd, 0, 5)
        Me.OptLyo.Controls.Add(Me.ParSho, 0, 4)
        Me.OptLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptLyo.Location = New System.Drawing.Point(6, 19)
        Me.OptLyo.Name = "OptLyo"
        Me.OptLyo.RowCount = 9
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.OptLyo.Size = New System.Drawing.Size(136, 237)
        '
        'ParCre
        '
        Me.ParCre.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ParCre.AutoSize = True
        Me.ParCre.Location = New System.Drawing.Point(3, 3)
        Me.ParCre.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ParCre.Name = "ParCre"
        Me.ParCre.Size = New System.Drawing.Size(130, 24)
        Me.ParCre.Text = "Create"
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.AutoSize = True
        Me.ShoHlp.Location = New System.Drawing.Point(3, 213)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(130, 24)
        Me.ShoHlp.Text = "Help ..."
        '
        'ParDel
        '
        Me.ParDel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ParDel.AutoSize = True
        Me.ParDel.Location = New System.Drawing.Point(3, 27)
        Me.ParDel.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ParDel.Name = "ParDel"
        Me.ParDel.Size = New System.Drawing.Size(130, 24)
        Me.ParDel.Text = "Delete"
        '
        'PtrAdd
        '
        Me.PtrAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PtrAdd.AutoSize = True
        Me.PtrAdd.Location = New System.Drawing.Point(3, 183)
        Me.PtrAdd.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.PtrAdd.Name = "PtrAdd"
        Me.PtrAdd.Size = New System.Drawing.Size(130, 24)
        Me.PtrAdd.Text = "< Add Pointer"
        '
        'ParRen
        '
        Me.ParRen.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ParRen.AutoSize = True
        Me.ParRen.Location = New System.Drawing.Point(3, 51)
        Me.ParRen.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.ParRen.Name = "ParRen"
        Me.ParRen.Size = New System.Drawing.Size(130, 24)
        Me.ParRen.Text = "Rename"
        '
        'ObjRem
        '
        Me.ObjRem.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ObjRem.AutoSize = True
        Me.ObjRem.Location = New System.Drawing.Point(3, 159)
        Me.ObjRem.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ObjRem.Name = "ObjRem"
        Me.ObjRem.Size = New System.Drawing.Size(130, 24)
        Me.ObjRem.Text = "< Remove Objects"
        '
        'ParAud
        '
        Me.ParAud.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ParAud.AutoSize = True
        Me.ParAud.Location = New System.Drawing.Point(3, 81)
        Me.ParAud.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ParAud.Name = "ParAud"
        Me.ParAud.Size = New System.Drawing.Size(130, 24)
        Me.ParAud.Text = "Audit"
        '
        'ObjAdd
        '
        Me.ObjAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ObjAdd.AutoSize = True
        Me.ObjAdd.Location = New System.Drawing.Point(3, 135)
        Me.ObjAdd.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ObjAdd.Name = "ObjAdd"
        Me.ObjAdd.Size = New System.Drawing.Size(130, 24)
        Me.ObjAdd.Text = "< Add Objects"
        '
        'ParSho
        '
        Me.ParSho.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ParSho.AutoSize = True
        Me.ParSho.Location = New System.Drawing.Point(3, 105)
        Me.ParSho.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.ParSho.Name = "ParSho"
        Me.ParSho.Size = New System.Drawing.Size(130, 24)
        Me.ParSho.Text = "Show"
        '
        'ParFrm
        '
        Me.ParFrm.Controls.Add(Me.ParGrd)
        Me.ParFrm.Controls.Add(Me.ParBar)
        Me.ParFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParFrm.Location = New System.Drawing.Point(0, 0)
        Me.ParFrm.Name = "ParFrm"
        Me.ParFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.ParFrm.Size = New System.Drawing.Size(539, 250)
        Me.ParFrm.Text = "Defined Parcels"
        '
        'ParGrd
        '
        Me.ParGrd.AllowUserToAddRows = False
        Me.ParGrd.AllowUserToDeleteRows = False
        Me.ParGrd.AllowUserToResizeRows = False
        Me.ParGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        dataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ParGrd.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle3
        Me.ParGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ParGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ParNam, Me.ParObj, Me.ParDes})
        dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        dataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        dataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        dataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        dataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        dataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ParGrd.DefaultCellStyle = dataGridViewCellStyle4
        Me.ParGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParGrd.Location = New System.Drawing.Point(6, 16)
        Me.ParGrd.Name = "ParGrd"
        Me.ParGrd.RowHeadersVisible = False
        Me.ParGrd.RowTemplate.Height = 18
        Me.ParGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ParGrd.Size = New System.Drawing.Size(501, 228)
        '
        'ParNam
        '
        Me.ParNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ParNam.HeaderText = "Name"
        Me.ParNam.Name = "ParNam"
        Me.ParNam.ReadOnly = True
        Me.ParNam.Width = 59
        '
        'ParObj
        '
        Me.ParObj.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ParObj.HeaderText = "Objs"
        Me.ParObj.Name = "ParObj"
        Me.ParObj.ReadOnly = True
        Me.ParObj.Width = 54
        '
        'ParDes
        '
        Me.ParDes.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ParDes.HeaderText = "Description"
        Me.ParDes.Name = "ParDes"
        '
        'ParBar
        '
        Me.ParBar.Dock = System.Windows.Forms.DockStyle.Right
        Me.ParBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ParBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelAll, Me.SelNon, Me.SelEmp})
        Me.ParBar.Location = New System.Drawing.Point(507, 16)
        Me.ParBar.Name = "ParBar"
        Me.ParBar.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.ParBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ParBar.Size = New System.Drawing.Size(26, 228)
        '
        'SelAll
        '
        Me.SelAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelAll.Image = My.Resources.Resources.CHECK1_DK
        Me.SelAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SelAll.Name = "SelAll"
        Me.SelAll.Size = New System.Drawing.Size(19, 20)
        Me.SelAll.Tag = "CHECK1"
        Me.SelAll.Text = "Select All"
        '
        'SelNon
        '
        Me.SelNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelNon.Image = My.Resources.Resources.CHECK0_DK
        Me.SelNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SelNon.Name = "SelNon"
        Me.SelNon.Size = New System.Drawing.Size(19, 20)
        Me.SelNon.Tag = "CHECK0"
        Me.SelNon.Text = "Clear All"
        '
        'SelEmp
        '
        Me.SelEmp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelEmp.Image = My.Resources.Resources.CHECK3_DK
        Me.SelEmp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SelEmp.Name = "SelEmp"
        Me.SelEmp.Size = New System.Drawing.Size(19, 20)
        Me.SelEmp.Tag = "CHECK3"
        Me.SelEmp.Text = "Select Empty"
        '
        'RgtLyo
        '
        Me.RgtLyo.AutoSize = True
        Me.RgtLyo.ColumnCount = 1
        Me.RgtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.RgtLyo.Controls.Add(Me.OptFrm, 0, 0)
        Me.RgtLyo.Controls.Add(Me.PlnFrm, 0, 1)
        Me.RgtLyo.Location = New System.Drawing.Point(548, 0)
        Me.RgtLyo.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.RgtLyo.Name = "RgtLyo"
        Me.RgtLyo.RowCount = 1
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RgtLyo.Size = New System.Drawing.Size(154, 497)
        '
        'PrpFrm
        '
        Me.PrpFrm.Controls.Add(Me.PrpGrd)
        Me.PrpFrm.Controls.Add(Me.PrpBar)
        Me.PrpFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpFrm.Location = New System.Drawing.Point(0, 0)
        Me.PrpFrm.Name = "PrpFrm"
        Me.PrpFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.PrpFrm.Size = New System.Drawing.Size(539, 243)
        Me.PrpFrm.Text = "Properties"
        '
        'PrpGrd
        '
        Me.PrpGrd.AllowUserToResizeColumns = False
        Me.PrpGrd.AllowUserToResizeRows = False
        Me.PrpGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        dataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        dataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        dataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        dataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        dataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrpGrd.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle5
        Me.PrpGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrpGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FldCol, Me.ValCol})
        dataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        dataGridViewCellStyle6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        dataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        dataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        dataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        dataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PrpGrd.DefaultCellStyle = dataGridViewCellStyle6
        Me.PrpGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpGrd.Location = New System.Drawing.Point(6, 16)
        Me.PrpGrd.Name = "PrpGrd"
        Me.PrpGrd.RowHeadersWidth = 24
        Me.PrpGrd.RowTemplate.Height = 20
        Me.PrpGrd.Size = New System.Drawing.Size(501, 221)
        '
        'FldCol
        '
        Me.FldCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.FldCol.HeaderText = "Field"
        Me.FldCol.Name = "FldCol"
        Me.FldCol.Width = 54
        '
        'ValCol
        '
        Me.ValCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ValCol.HeaderText = "Value"
        Me.ValCol.Name = "ValCol"
        '
        'PrpBar
        '
        Me.PrpBar.Dock = System.Windows.Forms.DockStyle.Right
        Me.PrpBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.PrpBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrpSav, Me.PrpOne, Me.PrpAdd, Me.PrpDel, Me.PrpSrt, Me.PrpTwo, Me.PrpCpy, Me.PrpFil})
        Me.PrpBar.Location = New System.Drawing.Point(507, 16)
        Me.PrpBar.Name = "PrpBar"
        Me.PrpBar.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PrpBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.PrpBar.Size = New System.Drawing.Size(26, 221)
        '
        'PrpSav
        '
        Me.PrpSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrpSav.Image = My.Resources.Resources.SAVE_DK
        Me.PrpSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.PrpSav.Name = "PrpSav"
        Me.PrpSav.Size = New System.Drawing.Size(19, 20)
        Me.PrpSav.Tag = "SAVE"
        Me.PrpSav.Text = "Save Changes"
        '
        'PrpOne
        '
        Me.PrpOne.Name = "PrpOne"
        Me.PrpOne.Size = New System.Drawing.Size(19, 6)
        '
        'PrpAdd
        '
        Me.PrpAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrpAdd.Image = My.Resources.Resources.ROWADDBOT_DK
        Me.PrpAdd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.PrpAdd.Name = "PrpAdd"
        Me.PrpAdd.Size = New System.Drawing.Size(19, 20)
        Me.PrpAdd.Tag = "ROWADDBOT"
        Me.PrpAdd.Text = "Row Add"
        '
        'PrpDel
        '
        Me.PrpDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrpDel.Image = My.Resources.Resources.ROWDELBOT_DK
        Me.PrpDel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.PrpDel.Name = "PrpDel"
        Me.PrpDel.Size = New System.Drawing.Size(19, 20)
        Me.PrpDel.Tag = "ROWDELBOT"
        Me.PrpDel.Text = "Row Delete"
        '
        'PrpSrt
        '
        Me.PrpSrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrpSrt.Image = My.Resources.Resources.SORTASC_DK
        Me.PrpSrt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.PrpSrt.Name = "PrpSrt"
        Me.PrpSrt.Size = New System.Drawing.Size(19, 20)
        Me.PrpSrt.Tag = "SORTASC"
        Me.PrpSrt.Text = "Row Sort"
        '
        'PrpTwo
        '
        Me.PrpTwo.Name = "PrpTwo"
        Me.PrpTwo.Size = New System.Drawing.Size(19, 6)
        '
        'PrpCpy
        '
        Me.PrpCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrpCpy.Image = My.Resources.Resources.COPY_DK
        Me.PrpCpy.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.PrpCpy.Name = "PrpCpy"
        Me.PrpCpy.Size = New System.Drawing.Size(19, 20)
        Me.PrpCpy.Tag = "COPY"
        Me.PrpCpy.Text = "Copy to Clipboard"
        '
        'PrpFil
        '
        Me.PrpFil.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrpFil.Image = My.Resources.Resources.EXPORT_DK
        Me.PrpFil.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.PrpFil.Name = "PrpFil"
        Me.PrpFil.Size = New System.Drawing.Size(19, 20)
        Me.PrpFil.Tag = "EXPORT"
        Me.PrpFil.Text = "Send To File"
        '
        'HorSpl
        '
        Me.HorSpl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HorSpl.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.HorSpl.Location = New System.Drawing.Point(3, 3)
        Me.HorSpl.Name = "HorSpl"
        Me.HorSpl.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'HorSpl.Panel1
        '
        Me.HorSpl.Panel1.Controls.Add(Me.ParFrm)
        '
        'HorSpl.Panel2
        '
        Me.HorSpl.Panel2.Controls.Add(Me.PrpFrm)
        Me.HorSpl.Size = New System.Drawing.Size(539, 497)
        Me.HorSpl.SplitterDistance = 250
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.Controls.Add(Me.RgtLyo, 1, 0)
        Me.FrmLyo.Controls.Add(Me.HorSpl, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 1
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(705, 503)
        '
        'ParManager
        '
        Me.ClientSize = New System.Drawing.Size(708, 509)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(420, 540)
        Me.Name = "ParManager"
        Me.Padding = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Parcel Manager"
        Me.PlnFrm.ResumeLayout(False)
        Me.PlnFrm.PerformLayout()
        Me.PlnLyo.ResumeLayout(False)
        Me.PlnLyo.PerformLayout()
        Me.OptFrm.ResumeLayout(False)
        Me.OptFrm.PerformLayout()
        Me.OptLyo.ResumeLayout(False)
        Me.OptLyo.PerformLayout()
        Me.ParFrm.ResumeLayout(False)
        Me.ParFrm.PerformLayout()
        Me.ParBar.ResumeLayout(False)
        Me.ParBar.PerformLayout()
        Me.RgtLyo.ResumeLayout(False)
        Me.RgtLyo.PerformLayout()
        Me.PrpFrm.ResumeLayout(False)
        Me.PrpFrm.PerformLayout()
        Me.PrpBar.ResumeLayout(False)
        Me.PrpBar.PerformLayout()
        Me.HorSpl.Panel1.ResumeLayout(False)
        Me.HorSpl.Panel2.ResumeLayout(False)
        Me.HorSpl.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents PreLbl As Label
    Public WithEvents PlnPre As TextBox
    Public WithEvents StaLbl As Label
    Public WithEvents PlnBeg As TextBox
    Public WithEvents PlnLbl As CheckBox
    Public WithEvents PlnPad As CheckBox
    Public WithEvents PlnSel As Button
    Public WithEvents PlnRes As Label
    Public WithEvents PlnFrm As GroupBox
    Public WithEvents PlnPrc As Button
    Friend WithEvents OptFrm As GroupBox
    Public WithEvents ParCre As Button
    Public WithEvents ParDel As Button
    Public WithEvents PtrAdd As Button
    Public WithEvents ObjRem As Button
    Public WithEvents ObjAdd As Button
    Public WithEvents ParSho As Button
    Public WithEvents ParAud As Button
    Public WithEvents ParRen As Button
    Friend WithEvents ParFrm As GroupBox
    Friend WithEvents ParGrd As DataGridView
    Public WithEvents ShoHlp As Button
    Friend WithEvents PlnLyo As TableLayoutPanel
    Friend WithEvents RgtLyo As TableLayoutPanel
    Friend WithEvents PlnNum As RadioButton
    Friend WithEvents PlnTxt As RadioButton
    Friend WithEvents OptLyo As TableLayoutPanel
    Friend WithEvents ParNam As DataGridViewTextBoxColumn
    Friend WithEvents ParObj As DataGridViewTextBoxColumn
    Friend WithEvents ParDes As DataGridViewTextBoxColumn
    Friend WithEvents PrpFrm As GroupBox
    Friend WithEvents PrpBar As ToolStrip
    Friend WithEvents PrpAdd As ToolStripButton
    Friend WithEvents PrpDel As ToolStripButton
    Friend WithEvents PrpSrt As ToolStripButton
    Friend WithEvents PrpTwo As ToolStripSeparator
    Friend WithEvents PrpFil As ToolStripButton
    Friend WithEvents PrpGrd As DataGridView
    Friend WithEvents FldCol As DataGridViewTextBoxColumn
    Friend WithEvents ValCol As DataGridViewTextBoxColumn
    Friend WithEvents ParBar As ToolStrip
    Friend WithEvents SelAll As ToolStripButton
    Friend WithEvents SelNon As ToolStripButton
    Friend WithEvents SelEmp As ToolStripButton
    Friend WithEvents PrpSav As ToolStripButton
    Friend WithEvents PrpOne As ToolStripSeparator
    Friend WithEvents HorSpl As SplitContainer
    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents PrpCpy As ToolStripButton
End Class
