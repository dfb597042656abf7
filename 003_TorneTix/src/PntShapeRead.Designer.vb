<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PntShapeRead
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.GrpLst = New System.Windows.Forms.ComboBox
        Me.Accept = New System.Windows.Forms.Button
        Me.Cancel = New System.Windows.Forms.Button
        Me.ShoHlp = New System.Windows.Forms.Button
        Me.OutFrm = New System.Windows.Forms.GroupBox
        Me.PrcLyo = New System.Windows.Forms.TableLayoutPanel
        Me.GrpLbl = New System.Windows.Forms.Label
        Me.PrmFrm = New System.Windows.Forms.GroupBox
        Me.ShpLyo = New System.Windows.Forms.TableLayoutPanel
        Me.ShpLab = New System.Windows.Forms.Label
        Me.ShpSel = New System.Windows.Forms.Button
        Me.ShpFil = New System.Windows.Forms.Label
        Me.FldFrm = New System.Windows.Forms.GroupBox
        Me.FldLyo = New System.Windows.Forms.TableLayoutPanel
        Me.NorLab = New System.Windows.Forms.Label
        Me.PntFld = New System.Windows.Forms.ComboBox
        Me.DesLab = New System.Windows.Forms.Label
        Me.ElvLab = New System.Windows.Forms.Label
        Me.EasLab = New System.Windows.Forms.Label
        Me.PntLab = New System.Windows.Forms.Label
        Me.EasFld = New System.Windows.Forms.ComboBox
        Me.ElvFld = New System.Windows.Forms.ComboBox
        Me.DesFld = New System.Windows.Forms.ComboBox
        Me.NorFld = New System.Windows.Forms.ComboBox
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.ExtFrm = New System.Windows.Forms.GroupBox
        Me.ExtGrd = New System.Windows.Forms.DataGridView
        Me.FldTog = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.FldHdr = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FldTyp = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FldLen = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FldDec = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel
        Me.ExtLyo = New System.Windows.Forms.TableLayoutPanel
        Me.ClsLab = New System.Windows.Forms.Label
        Me.ClsNam = New System.Windows.Forms.TextBox
        Me.OutFrm.SuspendLayout()
        Me.PrcLyo.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.ShpLyo.SuspendLayout()
        Me.FldFrm.SuspendLayout()
        Me.FldLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.ExtFrm.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.ExtLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'GrpLst
        '
        Me.GrpLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpLst.BackColor = System.Drawing.SystemColors.Window
        Me.GrpLst.Location = New System.Drawing.Point(75, 3)
        Me.GrpLst.Name = "GrpLst"
        Me.GrpLst.Size = New System.Drawing.Size(186, 21)
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Enabled = False
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(77, 30)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Location = New System.Drawing.Point(86, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(77, 30)
        Me.Cancel.Text = "Cancel"
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.Location = New System.Drawing.Point(169, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(79, 30)
        Me.ShoHlp.Text = "Help ..."
        '
        'OutFrm
        '
        Me.OutFrm.AutoSize = True
        Me.OutFrm.Controls.Add(Me.PrcLyo)
        Me.OutFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OutFrm.Location = New System.Drawing.Point(3, 388)
        Me.OutFrm.Name = "OutFrm"
        Me.OutFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.OutFrm.Size = New System.Drawing.Size(276, 52)
        Me.OutFrm.Text = "Output"
        '
        'PrcLyo
        '
        Me.PrcLyo.AutoSize = True
        Me.PrcLyo.ColumnCount = 3
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.PrcLyo.Controls.Add(Me.GrpLbl, 0, 0)
        Me.PrcLyo.Controls.Add(Me.GrpLst, 1, 0)
        Me.PrcLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcLyo.Location = New System.Drawing.Point(6, 19)
        Me.PrcLyo.Name = "PrcLyo"
        Me.PrcLyo.RowCount = 1
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.PrcLyo.Size = New System.Drawing.Size(264, 27)
        '
        'GrpLbl
        '
        Me.GrpLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.GrpLbl.AutoSize = True
        Me.GrpLbl.Location = New System.Drawing.Point(3, 7)
        Me.GrpLbl.Name = "GrpLbl"
        Me.GrpLbl.Size = New System.Drawing.Size(66, 13)
        Me.GrpLbl.Text = "Point Group:"
        Me.GrpLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = True
        Me.PrmFrm.Controls.Add(Me.ShpLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.PrmFrm.Size = New System.Drawing.Size(276, 71)
        Me.PrmFrm.Text = "Process"
        '
        'ShpLyo
        '
        Me.ShpLyo.AutoSize = True
        Me.ShpLyo.ColumnCount = 3
        Me.ShpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.ShpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ShpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.ShpLyo.Controls.Add(Me.ShpLab, 0, 0)
        Me.ShpLyo.Controls.Add(Me.ShpSel, 2, 0)
        Me.ShpLyo.Controls.Add(Me.ShpFil, 1, 0)
        Me.ShpLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShpLyo.Location = New System.Drawing.Point(6, 19)
        Me.ShpLyo.Name = "ShpLyo"
        Me.ShpLyo.RowCount = 1
        Me.ShpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.ShpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ShpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.ShpLyo.Size = New System.Drawing.Size(264, 46)
        '
        'ShpLab
        '
        Me.ShpLab.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShpLab.AutoSize = True
        Me.ShpLab.Location = New System.Drawing.Point(3, 3)
        Me.ShpLab.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShpLab.Name = "ShpLab"
        Me.ShpLab.Size = New System.Drawing.Size(26, 13)
        Me.ShpLab.Text = "File:"
        Me.ShpLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ShpSel
        '
        Me.ShpSel.Location = New System.Drawing.Point(237, 3)
        Me.ShpSel.Name = "ShpSel"
        Me.ShpSel.Size = New System.Drawing.Size(24, 21)
        Me.ShpSel.Text = "..."
        '
        'ShpFil
        '
        Me.ShpFil.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShpFil.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ShpFil.Location = New System.Drawing.Point(35, 2)
        Me.ShpFil.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ShpFil.Name = "ShpFil"
        Me.ShpFil.Size = New System.Drawing.Size(196, 42)
        Me.ShpFil.Text = " "
        '
        'FldFrm
        '
        Me.FldFrm.AutoSize = True
        Me.FldFrm.Controls.Add(Me.FldLyo)
        Me.FldFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FldFrm.Location = New System.Drawing.Point(3, 80)
        Me.FldFrm.Name = "FldFrm"
        Me.FldFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.FldFrm.Size = New System.Drawing.Size(276, 150)
        Me.FldFrm.Text = "Fields"
        '
        'FldLyo
        '
        Me.FldLyo.AutoSize = True
        Me.FldLyo.ColumnCount = 2
        Me.FldLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.FldLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FldLyo.Controls.Add(Me.NorLab, 0, 1)
        Me.FldLyo.Controls.Add(Me.PntFld, 1, 0)
        Me.FldLyo.Controls.Add(Me.DesLab, 0, 4)
        Me.FldLyo.Controls.Add(Me.ElvLab, 0, 3)
        Me.FldLyo.Controls.Add(Me.EasLab, 0, 2)
        Me.FldLyo.Controls.Add(Me.PntLab, 0, 0)
        Me.FldLyo.Controls.Add(Me.EasFld, 1, 2)
        Me.FldLyo.Controls.Add(Me.ElvFld, 1, 3)
        Me.FldLyo.Controls.Add(Me.DesFld, 1, 4)
        Me.FldLyo.Controls.Add(Me.NorFld, 1, 1)
        Me.FldLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FldLyo.Location = New System.Drawing.Point(6, 19)
        Me.FldLyo.Name = "FldLyo"
        Me.FldLyo.RowCount = 5
        Me.FldLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FldLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FldLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FldLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FldLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FldLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FldLyo.Size = New System.Drawing.Size(264, 125)
        '
        'NorLab
        '
        Me.NorLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.NorLab.AutoSize = True
        Me.NorLab.Location = New System.Drawing.Point(16, 31)
        Me.NorLab.Name = "NorLab"
        Me.NorLab.Size = New System.Drawing.Size(50, 13)
        Me.NorLab.Text = "Northing:"
        Me.NorLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PntFld
        '
        Me.PntFld.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PntFld.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PntFld.FormattingEnabled = True
        Me.PntFld.Items.AddRange(New Object() {"<Auto>"})
        Me.PntFld.Location = New System.Drawing.Point(72, 2)
        Me.PntFld.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PntFld.Name = "PntFld"
        Me.PntFld.Size = New System.Drawing.Size(189, 21)
        Me.PntFld.Sorted = True
        '
        'DesLab
        '
        Me.DesLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DesLab.AutoSize = True
        Me.DesLab.Location = New System.Drawing.Point(3, 106)
        Me.DesLab.Name = "DesLab"
        Me.DesLab.Size = New System.Drawing.Size(63, 13)
        Me.DesLab.Text = "Description:"
        Me.DesLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ElvLab
        '
        Me.ElvLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ElvLab.AutoSize = True
        Me.ElvLab.Location = New System.Drawing.Point(12, 81)
        Me.ElvLab.Name = "ElvLab"
        Me.ElvLab.Size = New System.Drawing.Size(54, 13)
        Me.ElvLab.Text = "Elevation:"
        Me.ElvLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'EasLab
        '
        Me.EasLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.EasLab.AutoSize = True
        Me.EasLab.Location = New System.Drawing.Point(21, 56)
        Me.EasLab.Name = "EasLab"
        Me.EasLab.Size = New System.Drawing.Size(45, 13)
        Me.EasLab.Text = "Easting:"
        Me.EasLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PntLab
        '
        Me.PntLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.PntLab.AutoSize = True
        Me.PntLab.Location = New System.Drawing.Point(32, 6)
        Me.PntLab.Name = "PntLab"
        Me.PntLab.Size = New System.Drawing.Size(34, 13)
        Me.PntLab.Text = "Point:"
        Me.PntLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'EasFld
        '
        Me.EasFld.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EasFld.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EasFld.FormattingEnabled = True
        Me.EasFld.Items.AddRange(New Object() {"<ShapeEast>"})
        Me.EasFld.Location = New System.Drawing.Point(72, 52)
        Me.EasFld.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.EasFld.Name = "EasFld"
        Me.EasFld.Size = New System.Drawing.Size(189, 21)
        Me.EasFld.Sorted = True
        '
        'ElvFld
        '
        Me.ElvFld.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ElvFld.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ElvFld.FormattingEnabled = True
        Me.ElvFld.Items.AddRange(New Object() {"<ShapeElev>"})
        Me.ElvFld.Location = New System.Drawing.Point(72, 77)
        Me.ElvFld.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ElvFld.Name = "ElvFld"
        Me.ElvFld.Size = New System.Drawing.Size(189, 21)
        Me.ElvFld.Sorted = True
        '
        'DesFld
        '
        Me.DesFld.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DesFld.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DesFld.FormattingEnabled = True
        Me.DesFld.Location = New System.Drawing.Point(72, 102)
        Me.DesFld.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.DesFld.Name = "DesFld"
        Me.DesFld.Size = New System.Drawing.Size(189, 21)
        Me.DesFld.Sorted = True
        '
        'NorFld
        '
        Me.NorFld.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NorFld.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NorFld.FormattingEnabled = True
        Me.NorFld.Items.AddRange(New Object() {"<ShapeNorth>"})
        Me.NorFld.Location = New System.Drawing.Point(72, 27)
        Me.NorFld.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.NorFld.Name = "NorFld"
        Me.NorFld.Size = New System.Drawing.Size(189, 21)
        Me.NorFld.Sorted = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.ExtFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 4)
        Me.FrmLyo.Controls.Add(Me.OutFrm, 0, 3)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.FldFrm, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 5
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(282, 485)
        '
        'ExtFrm
        '
        Me.ExtFrm.AutoSize = True
        Me.ExtFrm.Controls.Add(Me.ExtLyo)
        Me.ExtFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtFrm.Location = New System.Drawing.Point(3, 236)
        Me.ExtFrm.Name = "ExtFrm"
        Me.ExtFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.ExtFrm.Size = New System.Drawing.Size(276, 146)
        Me.ExtFrm.Text = "Extended"
        '
        'ExtGrd
        '
        Me.ExtGrd.AllowUserToAddRows = False
        Me.ExtGrd.AllowUserToDeleteRows = False
        Me.ExtGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ExtGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FldTog, Me.FldHdr, Me.FldTyp, Me.FldLen, Me.FldDec})
        Me.ExtLyo.SetColumnSpan(Me.ExtGrd, 2)
        Me.ExtGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtGrd.Location = New System.Drawing.Point(3, 29)
        Me.ExtGrd.Name = "ExtGrd"
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ExtGrd.RowHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.ExtGrd.RowHeadersVisible = False
        Me.ExtGrd.RowHeadersWidth = 24
        Me.ExtGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ExtGrd.Size = New System.Drawing.Size(258, 89)
        '
        'FldTog
        '
        Me.FldTog.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.FldTog.HeaderText = "*"
        Me.FldTog.Name = "FldTog"
        Me.FldTog.Width = 17
        '
        'FldHdr
        '
        Me.FldHdr.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.FldHdr.HeaderText = "Name"
        Me.FldHdr.Name = "FldHdr"
        Me.FldHdr.ReadOnly = True
        Me.FldHdr.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FldHdr.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FldHdr.Width = 41
        '
        'FldTyp
        '
        Me.FldTyp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.FldTyp.HeaderText = "Type"
        Me.FldTyp.Name = "FldTyp"
        Me.FldTyp.ReadOnly = True
        Me.FldTyp.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FldTyp.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FldTyp.Width = 37
        '
        'FldLen
        '
        Me.FldLen.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.FldLen.HeaderText = "Len"
        Me.FldLen.Name = "FldLen"
        Me.FldLen.ReadOnly = True
        Me.FldLen.Width = 50
        '
        'FldDec
        '
        Me.FldDec.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.FldDec.HeaderText = "Dec"
        Me.FldDec.Name = "FldDec"
        Me.FldDec.ReadOnly = True
        Me.FldDec.Width = 52
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(15, 446)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(251, 36)
        '
        'ExtLyo
        '
        Me.ExtLyo.ColumnCount = 2
        Me.ExtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.ExtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ExtLyo.Controls.Add(Me.ClsNam, 1, 0)
        Me.ExtLyo.Controls.Add(Me.ClsLab, 0, 0)
        Me.ExtLyo.Controls.Add(Me.ExtGrd, 0, 1)
        Me.ExtLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtLyo.Location = New System.Drawing.Point(6, 19)
        Me.ExtLyo.Name = "ExtLyo"
        Me.ExtLyo.RowCount = 2
        Me.ExtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.ExtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ExtLyo.Size = New System.Drawing.Size(264, 121)
        '
        'ClsLab
        '
        Me.ClsLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ClsLab.AutoSize = True
        Me.ClsLab.Location = New System.Drawing.Point(3, 6)
        Me.ClsLab.Name = "ClsLab"
        Me.ClsLab.Size = New System.Drawing.Size(71, 13)
        Me.ClsLab.Text = "Classification:"
        Me.ClsLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ClsNam
        '
        Me.ClsNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClsNam.Location = New System.Drawing.Point(80, 3)
        Me.ClsNam.Name = "ClsNam"
        Me.ClsNam.Size = New System.Drawing.Size(181, 20)
        '
        'PntShapeRead
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(288, 491)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(275, 465)
        Me.Name = "PntShapeRead"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Point Shapefile Read"
        Me.OutFrm.ResumeLayout(False)
        Me.OutFrm.PerformLayout()
        Me.PrcLyo.ResumeLayout(False)
        Me.PrcLyo.PerformLayout()
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.ShpLyo.ResumeLayout(False)
        Me.ShpLyo.PerformLayout()
        Me.FldFrm.ResumeLayout(False)
        Me.FldFrm.PerformLayout()
        Me.FldLyo.ResumeLayout(False)
        Me.FldLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ExtFrm.ResumeLayout(False)
        Me.BtnLyo.ResumeLayout(False)
        Me.ExtLyo.ResumeLayout(False)
        Me.ExtLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents GrpLst As System.Windows.Forms.ComboBox
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents OutFrm As System.Windows.Forms.GroupBox
    Public WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Public WithEvents ShpSel As System.Windows.Forms.Button
    Friend WithEvents ShpLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents FldFrm As System.Windows.Forms.GroupBox
    Friend WithEvents FldLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents PntLab As System.Windows.Forms.Label
    Public WithEvents DesLab As System.Windows.Forms.Label
    Public WithEvents ElvLab As System.Windows.Forms.Label
    Public WithEvents EasLab As System.Windows.Forms.Label
    Public WithEvents NorLab As System.Windows.Forms.Label
    Friend WithEvents PntFld As System.Windows.Forms.ComboBox
    Friend WithEvents EasFld As System.Windows.Forms.ComboBox
    Friend WithEvents ElvFld As System.Windows.Forms.ComboBox
    Friend WithEvents DesFld As System.Windows.Forms.ComboBox
    Friend WithEvents NorFld As System.Windows.Forms.ComboBox
    Friend WithEvents ShpFil As System.Windows.Forms.Label
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrcLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents GrpLbl As System.Windows.Forms.Label
    Public WithEvents ExtFrm As System.Windows.Forms.GroupBox
    Friend WithEvents ExtGrd As System.Windows.Forms.DataGridView
    Public WithEvents ShpLab As System.Windows.Forms.Label
    Friend WithEvents FldTog As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents FldHdr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FldTyp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FldLen As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FldDec As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ExtLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ClsNam As System.Windows.Forms.TextBox
    Public WithEvents ClsLab As System.Windows.Forms.Label
End Class
