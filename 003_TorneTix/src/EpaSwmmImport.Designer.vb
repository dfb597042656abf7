<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EpaSwmmImport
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EpaSwmmImport))
        Me.Cancel = New System.Windows.Forms.Button
        Me.Accept = New System.Windows.Forms.Button
        Me.BlkFrm = New System.Windows.Forms.GroupBox
        Me.BlkLyo = New System.Windows.Forms.TableLayoutPanel
        Me.Label5 = New System.Windows.Forms.Label
        Me.FldLst = New System.Windows.Forms.ComboBox
        Me.LblCat = New System.Windows.Forms.Label
        Me.LblFil = New System.Windows.Forms.Label
        Me.FilSel = New System.Windows.Forms.Button
        Me.FilNam = New System.Windows.Forms.TextBox
        Me.LblLab = New System.Windows.Forms.Label
        Me.LabTpl = New System.Windows.Forms.TextBox
        Me.FldIns = New System.Windows.Forms.Button
        Me.CatGrd = New System.Windows.Forms.DataGridView
        Me.TblLbl = New System.Windows.Forms.Label
        Me.AliLst = New System.Windows.Forms.ComboBox
        Me.LabAli = New System.Windows.Forms.Label
        Me.LabBar = New System.Windows.Forms.Label
        Me.TblLst = New System.Windows.Forms.ComboBox
        Me.WrkBar = New System.Windows.Forms.ToolStrip
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton
        Me.TbrSav = New System.Windows.Forms.ToolStripButton
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator
        Me.TbrBro = New System.Windows.Forms.ToolStripButton
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton
        Me.TbrExl = New System.Windows.Forms.ToolStripButton
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton
        Me.LabHgt = New System.Windows.Forms.Label
        Me.CatSiz = New System.Windows.Forms.TextBox
        Me.LabCon = New System.Windows.Forms.Label
        Me.ConSiz = New System.Windows.Forms.TextBox
        Me.ShoHlp = New System.Windows.Forms.Button
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel
        Me.TooTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.BlkFrm.SuspendLayout()
        Me.BlkLyo.SuspendLayout()
        Me.WrkBar.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        'Cancel
        Me.Cancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(62, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(53, 26)
        Me.Cancel.Text = "Cancel"
        'Accept
        Me.Accept.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.Accept.BackColor = System.Drawing.SystemColors.Control
        Me.Accept.Enabled = False
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(53, 26)
        Me.Accept.Text = "OK"
        'BlkFrm
        Me.BlkFrm.AutoSize = True
        Me.BlkFrm.BackColor = System.Drawing.SystemColors.Control
        Me.BlkFrm.Controls.Add(Me.BlkLyo)
        Me.BlkFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkFrm.Location = New System.Drawing.Point(3, 3)
        Me.BlkFrm.Name = "BlkFrm"
        Me.BlkFrm.Size = New System.Drawing.Size(580, 402)
        Me.BlkFrm.Text = "Parameters"
        'BlkLyo
        Me.BlkLyo.AutoSize = True
        Me.BlkLyo.ColumnCount = 7
        Me.BlkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.BlkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BlkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.BlkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.BlkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.BlkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.BlkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.BlkLyo.Controls.Add(Me.Label5, 0, 5)
        Me.BlkLyo.Controls.Add(Me.FldLst, 1, 1)
        Me.BlkLyo.Controls.Add(Me.LblCat, 0, 1)
        Me.BlkLyo.Controls.Add(Me.LblFil, 0, 0)
        Me.BlkLyo.Controls.Add(Me.FilSel, 6, 0)
        Me.BlkLyo.Controls.Add(Me.FilNam, 1, 0)
        Me.BlkLyo.Controls.Add(Me.LblLab, 0, 2)
        Me.BlkLyo.Controls.Add(Me.LabTpl, 1, 2)
        Me.BlkLyo.Controls.Add(Me.FldIns, 6, 2)
        Me.BlkLyo.Controls.Add(Me.CatGrd, 1, 6)
        Me.BlkLyo.Controls.Add(Me.TblLbl, 0, 6)
        Me.BlkLyo.Controls.Add(Me.AliLst, 1, 3)
        Me.BlkLyo.Controls.Add(Me.LabAli, 0, 3)
        Me.BlkLyo.Controls.Add(Me.LabBar, 1, 4)
        Me.BlkLyo.Controls.Add(Me.TblLst, 1, 5)
        Me.BlkLyo.Controls.Add(Me.WrkBar, 6, 6)
        Me.BlkLyo.Controls.Add(Me.LabHgt, 2, 3)
        Me.BlkLyo.Controls.Add(Me.CatSiz, 3, 3)
        Me.BlkLyo.Controls.Add(Me.LabCon, 4, 3)
        Me.BlkLyo.Controls.Add(Me.ConSiz, 5, 3)
        Me.BlkLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkLyo.Location = New System.Drawing.Point(3, 16)
        Me.BlkLyo.Name = "BlkLyo"
        Me.BlkLyo.RowCount = 7
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.BlkLyo.Size = New System.Drawing.Size(574, 383)
        'Label5
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Location = New System.Drawing.Point(52, 183)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(42, 13)
        Me.Label5.Text = "Tables:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'FldLst
        Me.FldLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FldLst.BackColor = System.Drawing.SystemColors.Window
        Me.BlkLyo.SetColumnSpan(Me.FldLst, 5)
        Me.FldLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FldLst.Location = New System.Drawing.Point(100, 29)
        Me.FldLst.Name = "FldLst"
        Me.FldLst.Size = New System.Drawing.Size(444, 21)
        Me.FldLst.Sorted = True
        'LblCat
        Me.LblCat.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblCat.AutoSize = True
        Me.LblCat.BackColor = System.Drawing.SystemColors.Control
        Me.LblCat.Location = New System.Drawing.Point(3, 33)
        Me.LblCat.Name = "LblCat"
        Me.LblCat.Size = New System.Drawing.Size(91, 13)
        Me.LblCat.Text = "Catchment Fields:"
        Me.LblCat.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'LblFil
        Me.LblFil.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblFil.AutoSize = True
        Me.LblFil.BackColor = System.Drawing.SystemColors.Control
        Me.LblFil.Location = New System.Drawing.Point(37, 6)
        Me.LblFil.Name = "LblFil"
        Me.LblFil.Size = New System.Drawing.Size(57, 13)
        Me.LblFil.Text = "File Name:"
        Me.LblFil.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'FilSel
        Me.FilSel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.FilSel.BackColor = System.Drawing.SystemColors.Control
        Me.FilSel.Location = New System.Drawing.Point(550, 2)
        Me.FilSel.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.FilSel.Name = "FilSel"
        Me.FilSel.Size = New System.Drawing.Size(21, 21)
        Me.FilSel.Text = "..."
        Me.TooTip.SetToolTip(Me.FilSel, "Select Source File")
        'FilNam
        Me.FilNam.AcceptsReturn = True
        Me.FilNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilNam.BackColor = System.Drawing.SystemColors.Control
        Me.BlkLyo.SetColumnSpan(Me.FilNam, 5)
        Me.FilNam.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FilNam.Location = New System.Drawing.Point(100, 3)
        Me.FilNam.MaxLength = 0
        Me.FilNam.Name = "FilNam"
        Me.FilNam.ReadOnly = True
        Me.FilNam.Size = New System.Drawing.Size(444, 20)
        'LblLab
        Me.LblLab.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblLab.AutoSize = True
        Me.LblLab.BackColor = System.Drawing.SystemColors.Control
        Me.LblLab.Location = New System.Drawing.Point(11, 59)
        Me.LblLab.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.LblLab.Name = "LblLab"
        Me.LblLab.Size = New System.Drawing.Size(83, 13)
        Me.LblLab.Text = "Label Template:"
        Me.LblLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'LabTpl
        Me.LabTpl.AcceptsReturn = True
        Me.LabTpl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BlkLyo.SetColumnSpan(Me.LabTpl, 5)
        Me.LabTpl.Location = New System.Drawing.Point(100, 56)
        Me.LabTpl.Multiline = True
        Me.LabTpl.Name = "LabTpl"
        Me.LabTpl.Size = New System.Drawing.Size(444, 84)
        'FldIns
        Me.FldIns.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.FldIns.BackColor = System.Drawing.SystemColors.Control
        Me.FldIns.Location = New System.Drawing.Point(550, 54)
        Me.FldIns.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.FldIns.Name = "FldIns"
        Me.FldIns.Size = New System.Drawing.Size(21, 21)
        Me.FldIns.Text = "<"
        Me.TooTip.SetToolTip(Me.FldIns, "Insert Field")
        'CatGrd
        Me.CatGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.BlkLyo.SetColumnSpan(Me.CatGrd, 5)
        Me.CatGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CatGrd.Location = New System.Drawing.Point(100, 206)
        Me.CatGrd.Name = "CatGrd"
        Me.CatGrd.Size = New System.Drawing.Size(444, 174)
        'TblLbl
        Me.TblLbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TblLbl.AutoSize = True
        Me.TblLbl.BackColor = System.Drawing.SystemColors.Control
        Me.TblLbl.Location = New System.Drawing.Point(84, 209)
        Me.TblLbl.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.TblLbl.Name = "TblLbl"
        Me.TblLbl.Size = New System.Drawing.Size(10, 13)
        Me.TblLbl.Text = ":"
        Me.TblLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'AliLst
        Me.AliLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AliLst.BackColor = System.Drawing.SystemColors.Window
        Me.AliLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AliLst.Items.AddRange(New Object() {"TopLeft", "TopCenter", "TopRight", "MiddleLeft", "MiddleCenter", "MiddleRight", "BottomLeft", "BottomCenter", "BottomRight"})
        Me.AliLst.Location = New System.Drawing.Point(100, 146)
        Me.AliLst.Name = "AliLst"
        Me.AliLst.Size = New System.Drawing.Size(220, 21)
        'LabAli
        Me.LabAli.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabAli.AutoSize = True
        Me.LabAli.BackColor = System.Drawing.SystemColors.Control
        Me.LabAli.Location = New System.Drawing.Point(9, 149)
        Me.LabAli.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.LabAli.Name = "LabAli"
        Me.LabAli.Size = New System.Drawing.Size(85, 13)
        Me.LabAli.Text = "Label Alignment:"
        Me.LabAli.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'LabBar
        Me.LabBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.BlkLyo.SetColumnSpan(Me.LabBar, 5)
        Me.LabBar.Location = New System.Drawing.Point(100, 170)
        Me.LabBar.Name = "LabBar"
        Me.LabBar.Size = New System.Drawing.Size(444, 6)
        'TblLst
        Me.TblLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TblLst.BackColor = System.Drawing.SystemColors.Window
        Me.BlkLyo.SetColumnSpan(Me.TblLst, 5)
        Me.TblLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TblLst.Location = New System.Drawing.Point(100, 179)
        Me.TblLst.Name = "TblLst"
        Me.TblLst.Size = New System.Drawing.Size(444, 21)
        Me.TblLst.Sorted = True
        'WrkBar
        Me.WrkBar.Dock = System.Windows.Forms.DockStyle.None
        Me.WrkBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.WrkBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrCpy, Me.TbrSav, Me.SepOne, Me.TbrBro, Me.TbrTbl, Me.TbrExl, Me.TbrWrd})
        Me.WrkBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.WrkBar.Location = New System.Drawing.Point(547, 203)
        Me.WrkBar.Name = "WrkBar"
        Me.WrkBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.WrkBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.WrkBar.Size = New System.Drawing.Size(23, 149)
        'TbrCpy
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = My.Resources.Resources.COPY_DK
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(22, 20)
        Me.TbrCpy.Tag = "COPY"
        Me.TbrCpy.Text = "Copy"
        'TbrSav
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = My.Resources.Resources.SAVE_DK
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(22, 20)
        Me.TbrSav.Tag = "SAVE"
        Me.TbrSav.Text = "Save"
        'SepOne
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(22, 6)
        'TbrBro
        Me.TbrBro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrBro.Image = My.Resources.Resources.PRINT_DK
        Me.TbrBro.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrBro.Name = "TbrBro"
        Me.TbrBro.Size = New System.Drawing.Size(22, 20)
        Me.TbrBro.Tag = "PRINT"
        Me.TbrBro.Text = "Display in Browser"
        'TbrTbl
        Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrTbl.Image = My.Resources.Resources.CAD_DK
        Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrTbl.Name = "TbrTbl"
        Me.TbrTbl.Size = New System.Drawing.Size(22, 20)
        Me.TbrTbl.Tag = "CAD"
        Me.TbrTbl.Text = "Send to CAD"
        'TbrExl
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = My.Resources.Resources.EXCEL_DK
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(22, 20)
        Me.TbrExl.Tag = "EXCEL"
        Me.TbrExl.Text = "Send to Excel"
        'TbrWrd
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = My.Resources.Resources.WORD_DK
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(22, 20)
        Me.TbrWrd.Tag = "WORD"
        Me.TbrWrd.Text = "Send to Word"
        'LabHgt
        Me.LabHgt.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabHgt.AutoSize = True
        Me.LabHgt.BackColor = System.Drawing.SystemColors.Control
        Me.LabHgt.Location = New System.Drawing.Point(326, 150)
        Me.LabHgt.Name = "LabHgt"
        Me.LabHgt.Size = New System.Drawing.Size(41, 13)
        Me.LabHgt.Text = "Height:"
        Me.LabHgt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'CatSiz
        Me.CatSiz.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CatSiz.Location = New System.Drawing.Point(373, 146)
        Me.CatSiz.Name = "CatSiz"
        Me.CatSiz.Size = New System.Drawing.Size(54, 20)
        'LabCon
        Me.LabCon.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabCon.AutoSize = True
        Me.LabCon.BackColor = System.Drawing.SystemColors.Control
        Me.LabCon.Location = New System.Drawing.Point(433, 149)
        Me.LabCon.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.LabCon.Name = "LabCon"
        Me.LabCon.Size = New System.Drawing.Size(51, 13)
        Me.LabCon.Text = "Conduits:"
        Me.LabCon.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'ConSiz
        Me.ConSiz.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConSiz.Location = New System.Drawing.Point(490, 146)
        Me.ConSiz.Name = "ConSiz"
        Me.ConSiz.Size = New System.Drawing.Size(54, 20)
        'ShoHlp
        Me.ShoHlp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
        Me.ShoHlp.Location = New System.Drawing.Point(121, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(53, 26)
        Me.ShoHlp.Text = "Help"
        'FrmLyo
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BlkFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.Size = New System.Drawing.Size(586, 443)
        'BtnLyo
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(204, 411)
        Me.BtnLyo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(177, 32)
        'EpaSwmmImport
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(592, 449)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(360, 400)
        Me.Name = "EpaSwmmImport"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EPA SWMM Import"
        Me.BlkFrm.ResumeLayout(False)
        Me.BlkFrm.PerformLayout()
        Me.BlkLyo.ResumeLayout(False)
        Me.BlkLyo.PerformLayout()
        Me.WrkBar.ResumeLayout(False)
        Me.WrkBar.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents BlkFrm As System.Windows.Forms.GroupBox
    Public WithEvents LblFil As System.Windows.Forms.Label
    Public WithEvents FilNam As System.Windows.Forms.TextBox
    Public WithEvents FilSel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents BlkLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TooTip As System.Windows.Forms.ToolTip
    Public WithEvents LblLab As System.Windows.Forms.Label
    Friend WithEvents LabTpl As System.Windows.Forms.TextBox
    Public WithEvents FldLst As System.Windows.Forms.ComboBox
    Public WithEvents LblCat As System.Windows.Forms.Label
    Public WithEvents FldIns As System.Windows.Forms.Button
    Friend WithEvents WrkBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrBro As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents CatGrd As System.Windows.Forms.DataGridView
    Public WithEvents TblLbl As System.Windows.Forms.Label
    Public WithEvents AliLst As System.Windows.Forms.ComboBox
    Public WithEvents LabAli As System.Windows.Forms.Label
    Friend WithEvents LabBar As System.Windows.Forms.Label
    Public WithEvents LabCon As System.Windows.Forms.Label
    Public WithEvents TblLst As System.Windows.Forms.ComboBox
    Public WithEvents LabHgt As System.Windows.Forms.Label
    Friend WithEvents CatSiz As System.Windows.Forms.TextBox
    Friend WithEvents ConSiz As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
End Class
