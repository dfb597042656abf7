<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EntDataDraw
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EntDataDraw))
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.SelFrm = New System.Windows.Forms.GroupBox()
        Me.SelLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ObjRes = New System.Windows.Forms.Label()
        Me.ObjSel = New System.Windows.Forms.Button()
        Me.OptFrm = New System.Windows.Forms.GroupBox()
        Me.OptLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.MtxLab = New System.Windows.Forms.Label()
        Me.MtxAli = New System.Windows.Forms.ComboBox()
        Me.DelOld = New System.Windows.Forms.CheckBox()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrcFrm = New System.Windows.Forms.GroupBox()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.PrcTog = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.PrcRul = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrcDrw = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrcOpt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrcSiz = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrcRot = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrcLay = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrcCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrcLtp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PrcDes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SidBar = New System.Windows.Forms.ToolStrip()
        Me.TblNew = New System.Windows.Forms.ToolStripButton()
        Me.TblOpn = New System.Windows.Forms.ToolStripButton()
        Me.TblSav = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.RowAdd = New System.Windows.Forms.ToolStripButton()
        Me.RowIns = New System.Windows.Forms.ToolStripButton()
        Me.RowDel = New System.Windows.Forms.ToolStripButton()
        Me.RowUpp = New System.Windows.Forms.ToolStripButton()
        Me.RowDwn = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.ClpCut = New System.Windows.Forms.ToolStripButton()
        Me.ClpCpy = New System.Windows.Forms.ToolStripButton()
        Me.ClpPst = New System.Windows.Forms.ToolStripButton()
        Me.SepThr = New System.Windows.Forms.ToolStripSeparator()
        Me.PrtDat = New System.Windows.Forms.ToolStripButton()
        Me.ExpTbl = New System.Windows.Forms.ToolStripButton()
        Me.ExpExl = New System.Windows.Forms.ToolStripButton()
        Me.ExpWrd = New System.Windows.Forms.ToolStripButton()
        Me.SelFrm.SuspendLayout()
        Me.SelLyo.SuspendLayout()
        Me.OptFrm.SuspendLayout()
        Me.OptLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.PrcFrm.SuspendLayout()
        Me.SidBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'Accept
        '
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(96, 28)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(105, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(96, 28)
        Me.Cancel.Text = "Cancel"
        '
        'ShoHlp
        '
        Me.ShoHlp.Location = New System.Drawing.Point(207, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(96, 28)
        Me.ShoHlp.Text = "Help ..."
        '
        'SelFrm
        '
        Me.SelFrm.AutoSize = True
        Me.SelFrm.Controls.Add(Me.SelLyo)
        Me.SelFrm.Location = New System.Drawing.Point(6, 6)
        Me.SelFrm.Name = "SelFrm"
        Me.SelFrm.Size = New System.Drawing.Size(192, 49)
        Me.SelFrm.Text = "Process Objects"
        '
        'SelLyo
        '
        Me.SelLyo.AutoSize = True
        Me.SelLyo.ColumnCount = 2
        Me.SelLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SelLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SelLyo.Controls.Add(Me.ObjRes, 1, 0)
        Me.SelLyo.Controls.Add(Me.ObjSel, 0, 0)
        Me.SelLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelLyo.Location = New System.Drawing.Point(3, 16)
        Me.SelLyo.Name = "SelLyo"
        Me.SelLyo.RowCount = 1
        Me.SelLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SelLyo.Size = New System.Drawing.Size(186, 30)
        '
        'ObjRes
        '
        Me.ObjRes.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ObjRes.AutoSize = True
        Me.ObjRes.Location = New System.Drawing.Point(80, 8)
        Me.ObjRes.Name = "ObjRes"
        Me.ObjRes.Size = New System.Drawing.Size(103, 13)
        Me.ObjRes.Text = "(0) Objects Selected"
        '
        'ObjSel
        '
        Me.ObjSel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ObjSel.Location = New System.Drawing.Point(3, 3)
        Me.ObjSel.Name = "ObjSel"
        Me.ObjSel.Size = New System.Drawing.Size(71, 24)
        Me.ObjSel.Text = "< Select"
        '
        'OptFrm
        '
        Me.OptFrm.AutoSize = True
        Me.OptFrm.Controls.Add(Me.OptLyo)
        Me.OptFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptFrm.Location = New System.Drawing.Point(204, 6)
        Me.OptFrm.Name = "OptFrm"
        Me.OptFrm.Size = New System.Drawing.Size(428, 49)
        Me.OptFrm.Text = "Options"
        '
        'OptLyo
        '
        Me.OptLyo.AutoSize = True
        Me.OptLyo.ColumnCount = 3
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.Controls.Add(Me.MtxLab, 0, 0)
        Me.OptLyo.Controls.Add(Me.MtxAli, 1, 0)
        Me.OptLyo.Controls.Add(Me.DelOld, 2, 0)
        Me.OptLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptLyo.Location = New System.Drawing.Point(3, 16)
        Me.OptLyo.Name = "OptLyo"
        Me.OptLyo.RowCount = 1
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OptLyo.Size = New System.Drawing.Size(422, 30)
        '
        'MtxLab
        '
        Me.MtxLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MtxLab.AutoSize = True
        Me.MtxLab.Location = New System.Drawing.Point(3, 8)
        Me.MtxLab.Name = "MtxLab"
        Me.MtxLab.Size = New System.Drawing.Size(62, 13)
        Me.MtxLab.Text = "Mtext Align:"
        Me.MtxLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MtxAli
        '
        Me.MtxAli.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MtxAli.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MtxAli.FormattingEnabled = True
        Me.MtxAli.Items.AddRange(New Object() {"Top Left", "Top Center", "Top Right", "Middle Left", "Middle Center", "Middle Right", "Lower Left", "Lower Center", "Lower Right"})
        Me.MtxAli.Location = New System.Drawing.Point(71, 4)
        Me.MtxAli.Name = "MtxAli"
        Me.MtxAli.Size = New System.Drawing.Size(95, 21)
        '
        'DelOld
        '
        Me.DelOld.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DelOld.AutoSize = True
        Me.DelOld.Location = New System.Drawing.Point(172, 6)
        Me.DelOld.Name = "DelOld"
        Me.DelOld.Size = New System.Drawing.Size(124, 17)
        Me.DelOld.Text = "Delete Old Geometry"
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.PrcFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.SelFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.OptFrm, 1, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(638, 411)
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.BtnLyo.AutoSize = True
        Me.BtnLyo.ColumnCount = 3
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(166, 374)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BtnLyo.Size = New System.Drawing.Size(306, 34)
        '
        'PrcFrm
        '
        Me.FrmLyo.SetColumnSpan(Me.PrcFrm, 2)
        Me.PrcFrm.Controls.Add(Me.PrcGrd)
        Me.PrcFrm.Controls.Add(Me.SidBar)
        Me.PrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcFrm.Location = New System.Drawing.Point(6, 61)
        Me.PrcFrm.Name = "PrcFrm"
        Me.PrcFrm.Padding = New System.Windows.Forms.Padding(9, 3, 9, 9)
        Me.PrcFrm.Size = New System.Drawing.Size(626, 307)
        Me.PrcFrm.Text = "Control File Details"
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToResizeRows = False
        Me.PrcGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PrcTog, Me.PrcRul, Me.PrcDrw, Me.PrcOpt, Me.PrcSiz, Me.PrcRot, Me.PrcLay, Me.PrcCol, Me.PrcLtp, Me.PrcDes})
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
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersWidth = 26
        Me.PrcGrd.Size = New System.Drawing.Size(608, 256)
        '
        'PrcTog
        '
        Me.PrcTog.HeaderText = "*"
        Me.PrcTog.Name = "PrcTog"
        Me.PrcTog.Width = 17
        '
        'PrcRul
        '
        Me.PrcRul.HeaderText = "Rule"
        Me.PrcRul.Name = "PrcRul"
        Me.PrcRul.Width = 54
        '
        'PrcDrw
        '
        Me.PrcDrw.HeaderText = "Draw"
        Me.PrcDrw.Name = "PrcDrw"
        Me.PrcDrw.Width = 57
        '
        'PrcOpt
        '
        Me.PrcOpt.HeaderText = "Option"
        Me.PrcOpt.Name = "PrcOpt"
        Me.PrcOpt.Width = 63
        '
        'PrcSiz
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.PrcSiz.DefaultCellStyle = DataGridViewCellStyle3
        Me.PrcSiz.HeaderText = "Size"
        Me.PrcSiz.Name = "PrcSiz"
        Me.PrcSiz.Width = 52
        '
        'PrcRot
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.PrcRot.DefaultCellStyle = DataGridViewCellStyle4
        Me.PrcRot.HeaderText = "Rotate"
        Me.PrcRot.Name = "PrcRot"
        Me.PrcRot.Width = 64
        '
        'PrcLay
        '
        Me.PrcLay.HeaderText = "Layer"
        Me.PrcLay.Name = "PrcLay"
        Me.PrcLay.Width = 58
        '
        'PrcCol
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.PrcCol.DefaultCellStyle = DataGridViewCellStyle5
        Me.PrcCol.HeaderText = "Color"
        Me.PrcCol.Name = "PrcCol"
        Me.PrcCol.Width = 56
        '
        'PrcLtp
        '
        Me.PrcLtp.HeaderText = "Linetype"
        Me.PrcLtp.Name = "PrcLtp"
        Me.PrcLtp.Width = 72
        '
        'PrcDes
        '
        Me.PrcDes.HeaderText = "Description"
        Me.PrcDes.Name = "PrcDes"
        Me.PrcDes.Width = 85
        '
        'SidBar
        '
        Me.SidBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.SidBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TblNew, Me.TblOpn, Me.TblSav, Me.SepOne, Me.RowAdd, Me.RowIns, Me.RowDel, Me.RowUpp, Me.RowDwn, Me.SepTwo, Me.ClpCut, Me.ClpCpy, Me.ClpPst, Me.SepThr, Me.PrtDat, Me.ExpTbl, Me.ExpExl, Me.ExpWrd})
        Me.SidBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.SidBar.Location = New System.Drawing.Point(9, 16)
        Me.SidBar.Name = "SidBar"
        Me.SidBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.SidBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.SidBar.Size = New System.Drawing.Size(608, 26)
        '
        'TblNew
        '
        Me.TblNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TblNew.Image = Global.TorneTix.My.Resources.Resources.NEW_DK
        Me.TblNew.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TblNew.Name = "TblNew"
        Me.TblNew.Size = New System.Drawing.Size(23, 20)
        Me.TblNew.Tag = "NEW"
        Me.TblNew.Text = "New"
        '
        'TblOpn
        '
        Me.TblOpn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TblOpn.Image = Global.TorneTix.My.Resources.Resources.OPEN_DK
        Me.TblOpn.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TblOpn.Name = "TblOpn"
        Me.TblOpn.Size = New System.Drawing.Size(23, 20)
        Me.TblOpn.Tag = "OPEN"
        Me.TblOpn.Text = "Open"
        '
        'TblSav
        '
        Me.TblSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TblSav.Image = Global.TorneTix.My.Resources.Resources.SAVE_DK
        Me.TblSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TblSav.Name = "TblSav"
        Me.TblSav.Size = New System.Drawing.Size(23, 20)
        Me.TblSav.Tag = "SAVE"
        Me.TblSav.Text = "Save"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 23)
        '
        'RowAdd
        '
        Me.RowAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowAdd.Image = Global.TorneTix.My.Resources.Resources.ROWADDBOT_DK
        Me.RowAdd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.RowAdd.Name = "RowAdd"
        Me.RowAdd.Size = New System.Drawing.Size(23, 20)
        Me.RowAdd.Tag = "ROWADDBOT"
        Me.RowAdd.Text = "Add Row"
        '
        'RowIns
        '
        Me.RowIns.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowIns.Image = Global.TorneTix.My.Resources.Resources.ROWINSMID_DK
        Me.RowIns.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.RowIns.Name = "RowIns"
        Me.RowIns.Size = New System.Drawing.Size(23, 20)
        Me.RowIns.Tag = "ROWINSMID"
        Me.RowIns.Text = "Insert Row"
        '
        'RowDel
        '
        Me.RowDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowDel.Image = Global.TorneTix.My.Resources.Resources.ROWDELBOT_DK
        Me.RowDel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.RowDel.Name = "RowDel"
        Me.RowDel.Size = New System.Drawing.Size(23, 20)
        Me.RowDel.Tag = "ROWDELBOT"
        Me.RowDel.Text = "Delete Row"
        '
        'RowUpp
        '
        Me.RowUpp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowUpp.Image = Global.TorneTix.My.Resources.Resources.ROWMOVUPP_DK
        Me.RowUpp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.RowUpp.Name = "RowUpp"
        Me.RowUpp.Size = New System.Drawing.Size(23, 20)
        Me.RowUpp.Tag = "ROWMOVUPP"
        Me.RowUpp.Text = "Move Up"
        '
        'RowDwn
        '
        Me.RowDwn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowDwn.Image = Global.TorneTix.My.Resources.Resources.ROWMOVDNN_DK
        Me.RowDwn.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.RowDwn.Name = "RowDwn"
        Me.RowDwn.Size = New System.Drawing.Size(23, 20)
        Me.RowDwn.Tag = "ROWMOVDNN"
        Me.RowDwn.Text = "Move Down"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 23)
        '
        'ClpCut
        '
        Me.ClpCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClpCut.Image = Global.TorneTix.My.Resources.Resources.CUT_DK
        Me.ClpCut.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ClpCut.Name = "ClpCut"
        Me.ClpCut.Size = New System.Drawing.Size(23, 20)
        Me.ClpCut.Tag = "CUT"
        Me.ClpCut.Text = "Cut"
        '
        'ClpCpy
        '
        Me.ClpCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClpCpy.Image = Global.TorneTix.My.Resources.Resources.COPY_DK
        Me.ClpCpy.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ClpCpy.Name = "ClpCpy"
        Me.ClpCpy.Size = New System.Drawing.Size(23, 20)
        Me.ClpCpy.Tag = "COPY"
        Me.ClpCpy.Text = "Copy"
        '
        'ClpPst
        '
        Me.ClpPst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClpPst.Image = Global.TorneTix.My.Resources.Resources.PASTE_DK
        Me.ClpPst.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ClpPst.Name = "ClpPst"
        Me.ClpPst.Size = New System.Drawing.Size(23, 20)
        Me.ClpPst.Tag = "PASTE"
        Me.ClpPst.Text = "Paste"
        '
        'SepThr
        '
        Me.SepThr.Name = "SepThr"
        Me.SepThr.Size = New System.Drawing.Size(6, 23)
        '
        'PrtDat
        '
        Me.PrtDat.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrtDat.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.PrtDat.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.PrtDat.Name = "PrtDat"
        Me.PrtDat.Size = New System.Drawing.Size(23, 20)
        Me.PrtDat.Tag = "PRINT"
        Me.PrtDat.Text = "Display in Browser"
        '
        'ExpTbl
        '
        Me.ExpTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExpTbl.Image = Global.TorneTix.My.Resources.Resources.CAD_DK
        Me.ExpTbl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ExpTbl.Name = "ExpTbl"
        Me.ExpTbl.Size = New System.Drawing.Size(23, 20)
        Me.ExpTbl.Tag = "CAD"
        Me.ExpTbl.Text = "Send to CAD"
        '
        'ExpExl
        '
        Me.ExpExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExpExl.Image = Global.TorneTix.My.Resources.Resources.EXCEL_DK
        Me.ExpExl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ExpExl.Name = "ExpExl"
        Me.ExpExl.Size = New System.Drawing.Size(23, 20)
        Me.ExpExl.Tag = "EXCEL"
        Me.ExpExl.Text = "Send to Excel"
        '
        'ExpWrd
        '
        Me.ExpWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExpWrd.Image = Global.TorneTix.My.Resources.Resources.WORD_DK
        Me.ExpWrd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ExpWrd.Name = "ExpWrd"
        Me.ExpWrd.Size = New System.Drawing.Size(23, 20)
        Me.ExpWrd.Tag = "WORD"
        Me.ExpWrd.Text = "Send to Word"
        '
        'EntDataDraw
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(638, 411)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(650, 300)
        Me.Name = "EntDataDraw"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Entity Data Draw"
        Me.SelFrm.ResumeLayout(False)
        Me.SelFrm.PerformLayout()
        Me.SelLyo.ResumeLayout(False)
        Me.SelLyo.PerformLayout()
        Me.OptFrm.ResumeLayout(False)
        Me.OptFrm.PerformLayout()
        Me.OptLyo.ResumeLayout(False)
        Me.OptLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.PrcFrm.ResumeLayout(False)
        Me.PrcFrm.PerformLayout()
        Me.SidBar.ResumeLayout(False)
        Me.SidBar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents SelFrm As System.Windows.Forms.GroupBox
    Public WithEvents ObjSel As System.Windows.Forms.Button
    Public WithEvents ObjRes As System.Windows.Forms.Label
    Public WithEvents OptFrm As System.Windows.Forms.GroupBox
    Public WithEvents DelOld As System.Windows.Forms.CheckBox
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents PrcFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents SidBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TblOpn As System.Windows.Forms.ToolStripButton
    Friend WithEvents TblSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrtDat As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RowAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowIns As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowUpp As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowDwn As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ClpCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents ClpCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents ClpPst As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExpTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExpWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExpExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TblNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents MtxAli As System.Windows.Forms.ComboBox
    Public WithEvents MtxLab As System.Windows.Forms.Label
    Friend WithEvents OptLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SelLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrcTog As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents PrcRul As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrcDrw As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrcOpt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrcSiz As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrcRot As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrcLay As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrcCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrcLtp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrcDes As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
