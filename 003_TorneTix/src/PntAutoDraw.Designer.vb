Imports Autodesk.AutoCAD.Geometry

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PntAutoDraw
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PntAutoDraw))
        Me.OptFrm = New System.Windows.Forms.GroupBox()
        Me.OptLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.DelOld = New System.Windows.Forms.CheckBox()
        Me.FltAll = New System.Windows.Forms.CheckBox()
        Me.SplSeg = New System.Windows.Forms.TextBox()
        Me.SplWgt = New System.Windows.Forms.TextBox()
        Me.PrcMth = New System.Windows.Forms.ComboBox()
        Me.SegLab = New System.Windows.Forms.Label()
        Me.PrcLab = New System.Windows.Forms.Label()
        Me.WgtLab = New System.Windows.Forms.Label()
        Me.MidOrd = New System.Windows.Forms.TextBox()
        Me.MidLab = New System.Windows.Forms.Label()
        Me.PtsFrm = New System.Windows.Forms.GroupBox()
        Me.PtsLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SvySel = New System.Windows.Forms.Button()
        Me.SvyFil = New System.Windows.Forms.TextBox()
        Me.OptFil = New System.Windows.Forms.RadioButton()
        Me.OptGrp = New System.Windows.Forms.RadioButton()
        Me.GrpLst = New System.Windows.Forms.ComboBox()
        Me.GrpTmp = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.ConFrm = New System.Windows.Forms.GroupBox()
        Me.WrkGrd = New System.Windows.Forms.DataGridView()
        Me.ColTog = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColCod = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColSym = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColScl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColDrw = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ColCls = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ColFlt = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColLay = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColCol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColLtp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColDes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StaStr = New System.Windows.Forms.StatusStrip()
        Me.AdcFil = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ConBar = New System.Windows.Forms.ToolStrip()
        Me.TbrNew = New System.Windows.Forms.ToolStripButton()
        Me.TbrOpn = New System.Windows.Forms.ToolStripButton()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrAll = New System.Windows.Forms.ToolStripButton()
        Me.TbrNon = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrAdd = New System.Windows.Forms.ToolStripButton()
        Me.TbrIns = New System.Windows.Forms.ToolStripButton()
        Me.TbrDel = New System.Windows.Forms.ToolStripButton()
        Me.TbrMup = New System.Windows.Forms.ToolStripButton()
        Me.TbrMdn = New System.Windows.Forms.ToolStripButton()
        Me.TbrSrt = New System.Windows.Forms.ToolStripButton()
        Me.SepThr = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrCut = New System.Windows.Forms.ToolStripButton()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrPst = New System.Windows.Forms.ToolStripButton()
        Me.SepFou = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.OptFrm.SuspendLayout()
        Me.OptLyo.SuspendLayout()
        Me.PtsFrm.SuspendLayout()
        Me.PtsLyo.SuspendLayout()
        Me.ConFrm.SuspendLayout()
        Me.StaStr.SuspendLayout()
        Me.ConBar.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'OptFrm
        '
        Me.OptFrm.Controls.Add(Me.OptLyo)
        Me.OptFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptFrm.Location = New System.Drawing.Point(3, 84)
        Me.OptFrm.Name = "OptFrm"
        Me.OptFrm.Size = New System.Drawing.Size(555, 69)
        Me.OptFrm.Text = "Options"
        '
        'OptLyo
        '
        Me.OptLyo.ColumnCount = 5
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.OptLyo.Controls.Add(Me.DelOld, 4, 0)
        Me.OptLyo.Controls.Add(Me.FltAll, 4, 1)
        Me.OptLyo.Controls.Add(Me.SplSeg, 3, 0)
        Me.OptLyo.Controls.Add(Me.SplWgt, 3, 1)
        Me.OptLyo.Controls.Add(Me.PrcMth, 1, 0)
        Me.OptLyo.Controls.Add(Me.SegLab, 2, 0)
        Me.OptLyo.Controls.Add(Me.PrcLab, 0, 0)
        Me.OptLyo.Controls.Add(Me.WgtLab, 2, 1)
        Me.OptLyo.Controls.Add(Me.MidOrd, 1, 1)
        Me.OptLyo.Controls.Add(Me.MidLab, 0, 1)
        Me.OptLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptLyo.Location = New System.Drawing.Point(3, 16)
        Me.OptLyo.Name = "OptLyo"
        Me.OptLyo.RowCount = 2
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.OptLyo.Size = New System.Drawing.Size(549, 50)
        '
        'DelOld
        '
        Me.DelOld.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DelOld.AutoSize = True
        Me.DelOld.Location = New System.Drawing.Point(396, 3)
        Me.DelOld.Name = "DelOld"
        Me.DelOld.Size = New System.Drawing.Size(150, 19)
        Me.DelOld.Text = "Delete Previous Geometry"
        '
        'FltAll
        '
        Me.FltAll.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FltAll.AutoSize = True
        Me.FltAll.Location = New System.Drawing.Point(396, 28)
        Me.FltAll.Name = "FltAll"
        Me.FltAll.Size = New System.Drawing.Size(150, 19)
        Me.FltAll.Text = "Flatten All Geometry"
        '
        'SplSeg
        '
        Me.SplSeg.AcceptsReturn = True
        Me.SplSeg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplSeg.BackColor = System.Drawing.SystemColors.Window
        Me.SplSeg.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SplSeg.Location = New System.Drawing.Point(292, 3)
        Me.SplSeg.MaxLength = 0
        Me.SplSeg.Name = "SplSeg"
        Me.SplSeg.Size = New System.Drawing.Size(98, 20)
        '
        'SplWgt
        '
        Me.SplWgt.AcceptsReturn = True
        Me.SplWgt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplWgt.BackColor = System.Drawing.SystemColors.Window
        Me.SplWgt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SplWgt.Location = New System.Drawing.Point(292, 28)
        Me.SplWgt.MaxLength = 0
        Me.SplWgt.Name = "SplWgt"
        Me.SplWgt.Size = New System.Drawing.Size(98, 20)
        '
        'PrcMth
        '
        Me.PrcMth.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrcMth.BackColor = System.Drawing.SystemColors.Window
        Me.PrcMth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PrcMth.Items.AddRange(New Object() {"Generic Connect", "CS Style Coding", "EP Style Coding", "FBK Style Coding", "SDMS Figure Code", "TGO Style Coding"})
        Me.PrcMth.Location = New System.Drawing.Point(93, 3)
        Me.PrcMth.Name = "PrcMth"
        Me.PrcMth.Size = New System.Drawing.Size(98, 21)
        '
        'SegLab
        '
        Me.SegLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SegLab.AutoSize = True
        Me.SegLab.Location = New System.Drawing.Point(197, 6)
        Me.SegLab.Name = "SegLab"
        Me.SegLab.Size = New System.Drawing.Size(89, 13)
        Me.SegLab.Text = "Spline Segments:"
        Me.SegLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PrcLab
        '
        Me.PrcLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.PrcLab.AutoSize = True
        Me.PrcLab.Location = New System.Drawing.Point(7, 6)
        Me.PrcLab.Name = "PrcLab"
        Me.PrcLab.Size = New System.Drawing.Size(80, 13)
        Me.PrcLab.Text = "Linework Type:"
        Me.PrcLab.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'WgtLab
        '
        Me.WgtLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.WgtLab.AutoSize = True
        Me.WgtLab.Location = New System.Drawing.Point(210, 31)
        Me.WgtLab.Name = "WgtLab"
        Me.WgtLab.Size = New System.Drawing.Size(76, 13)
        Me.WgtLab.Text = "Spline Weight:"
        Me.WgtLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MidOrd
        '
        Me.MidOrd.AcceptsReturn = True
        Me.MidOrd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MidOrd.BackColor = System.Drawing.SystemColors.Window
        Me.MidOrd.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.MidOrd.Location = New System.Drawing.Point(93, 28)
        Me.MidOrd.MaxLength = 0
        Me.MidOrd.Name = "MidOrd"
        Me.MidOrd.Size = New System.Drawing.Size(98, 20)
        '
        'MidLab
        '
        Me.MidLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MidLab.AutoSize = True
        Me.MidLab.Location = New System.Drawing.Point(3, 31)
        Me.MidLab.Name = "MidLab"
        Me.MidLab.Size = New System.Drawing.Size(84, 13)
        Me.MidLab.Text = "Middle Ordinate:"
        Me.MidLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PtsFrm
        '
        Me.PtsFrm.AutoSize = True
        Me.PtsFrm.Controls.Add(Me.PtsLyo)
        Me.PtsFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PtsFrm.Location = New System.Drawing.Point(3, 3)
        Me.PtsFrm.Name = "PtsFrm"
        Me.PtsFrm.Size = New System.Drawing.Size(555, 75)
        Me.PtsFrm.Text = "Points From"
        '
        'PtsLyo
        '
        Me.PtsLyo.AutoSize = True
        Me.PtsLyo.ColumnCount = 3
        Me.PtsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PtsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PtsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PtsLyo.Controls.Add(Me.SvySel, 2, 1)
        Me.PtsLyo.Controls.Add(Me.SvyFil, 1, 1)
        Me.PtsLyo.Controls.Add(Me.OptFil, 0, 1)
        Me.PtsLyo.Controls.Add(Me.OptGrp, 0, 0)
        Me.PtsLyo.Controls.Add(Me.GrpLst, 1, 0)
        Me.PtsLyo.Controls.Add(Me.GrpTmp, 2, 0)
        Me.PtsLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PtsLyo.Location = New System.Drawing.Point(3, 16)
        Me.PtsLyo.Name = "PtsLyo"
        Me.PtsLyo.RowCount = 2
        Me.PtsLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PtsLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PtsLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PtsLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PtsLyo.Size = New System.Drawing.Size(549, 56)
        '
        'SvySel
        '
        Me.SvySel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SvySel.AutoSize = True
        Me.SvySel.Location = New System.Drawing.Point(516, 30)
        Me.SvySel.Name = "SvySel"
        Me.SvySel.Size = New System.Drawing.Size(30, 23)
        Me.SvySel.Text = "..."
        '
        'SvyFil
        '
        Me.SvyFil.AcceptsReturn = True
        Me.SvyFil.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SvyFil.BackColor = System.Drawing.SystemColors.Window
        Me.SvyFil.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SvyFil.Location = New System.Drawing.Point(79, 31)
        Me.SvyFil.MaxLength = 0
        Me.SvyFil.Name = "SvyFil"
        Me.SvyFil.Size = New System.Drawing.Size(431, 20)
        '
        'OptFil
        '
        Me.OptFil.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.OptFil.AutoSize = True
        Me.OptFil.Location = New System.Drawing.Point(3, 33)
        Me.OptFil.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.OptFil.Name = "OptFil"
        Me.OptFil.Size = New System.Drawing.Size(70, 17)
        Me.OptFil.Text = "Data File:"
        '
        'OptGrp
        '
        Me.OptGrp.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.OptGrp.AutoSize = True
        Me.OptGrp.Checked = True
        Me.OptGrp.Location = New System.Drawing.Point(3, 5)
        Me.OptGrp.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.OptGrp.Name = "OptGrp"
        Me.OptGrp.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.OptGrp.Size = New System.Drawing.Size(60, 17)
        Me.OptGrp.Text = "Group:"
        '
        'GrpLst
        '
        Me.GrpLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GrpLst.FormattingEnabled = True
        Me.GrpLst.Location = New System.Drawing.Point(79, 3)
        Me.GrpLst.Name = "GrpLst"
        Me.GrpLst.Size = New System.Drawing.Size(431, 21)
        Me.GrpLst.Sorted = True
        '
        'GrpTmp
        '
        Me.GrpTmp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpTmp.AutoSize = True
        Me.GrpTmp.Location = New System.Drawing.Point(516, 2)
        Me.GrpTmp.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GrpTmp.Name = "GrpTmp"
        Me.GrpTmp.Size = New System.Drawing.Size(30, 23)
        Me.GrpTmp.Text = "<"
        '
        'Accept
        '
        Me.Accept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(91, 24)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(100, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(91, 24)
        Me.Cancel.Text = "Cancel"
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.Location = New System.Drawing.Point(197, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(92, 24)
        Me.ShoHlp.Text = "Help ..."
        '
        'ConFrm
        '
        Me.ConFrm.Controls.Add(Me.WrkGrd)
        Me.ConFrm.Controls.Add(Me.StaStr)
        Me.ConFrm.Controls.Add(Me.ConBar)
        Me.ConFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConFrm.Location = New System.Drawing.Point(3, 159)
        Me.ConFrm.Name = "ConFrm"
        Me.ConFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 3)
        Me.ConFrm.Size = New System.Drawing.Size(555, 253)
        Me.ConFrm.Text = "Control File Details"
        '
        'WrkGrd
        '
        Me.WrkGrd.AllowUserToResizeRows = False
        Me.WrkGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.WrkGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.WrkGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.WrkGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColTog, Me.ColCod, Me.ColSym, Me.ColScl, Me.ColDrw, Me.ColCls, Me.ColFlt, Me.ColLay, Me.ColCol, Me.ColLtp, Me.ColDes})
        Me.WrkGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WrkGrd.Location = New System.Drawing.Point(6, 42)
        Me.WrkGrd.Margin = New System.Windows.Forms.Padding(3, 3, 3, 6)
        Me.WrkGrd.Name = "WrkGrd"
        Me.WrkGrd.RowHeadersWidth = 25
        Me.WrkGrd.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WrkGrd.Size = New System.Drawing.Size(543, 186)
        '
        'ColTog
        '
        Me.ColTog.FillWeight = 1.0!
        Me.ColTog.HeaderText = "*"
        Me.ColTog.MinimumWidth = 26
        Me.ColTog.Name = "ColTog"
        Me.ColTog.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColTog.ToolTipText = "Process"
        Me.ColTog.Width = 26
        '
        'ColCod
        '
        Me.ColCod.FillWeight = 1.0!
        Me.ColCod.HeaderText = "Code"
        Me.ColCod.MinimumWidth = 50
        Me.ColCod.Name = "ColCod"
        Me.ColCod.Width = 50
        '
        'ColSym
        '
        Me.ColSym.FillWeight = 1.0!
        Me.ColSym.HeaderText = "Symbol"
        Me.ColSym.MinimumWidth = 50
        Me.ColSym.Name = "ColSym"
        Me.ColSym.Width = 50
        '
        'ColScl
        '
        Me.ColScl.FillWeight = 1.0!
        Me.ColScl.HeaderText = "Scale"
        Me.ColScl.MinimumWidth = 50
        Me.ColScl.Name = "ColScl"
        Me.ColScl.Width = 50
        '
        'ColDrw
        '
        Me.ColDrw.FillWeight = 1.0!
        Me.ColDrw.HeaderText = "Connect"
        Me.ColDrw.MinimumWidth = 50
        Me.ColDrw.Name = "ColDrw"
        Me.ColDrw.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColDrw.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ColDrw.Width = 50
        '
        'ColCls
        '
        Me.ColCls.FillWeight = 1.0!
        Me.ColCls.HeaderText = "Close"
        Me.ColCls.MinimumWidth = 50
        Me.ColCls.Name = "ColCls"
        Me.ColCls.Width = 50
        '
        'ColFlt
        '
        Me.ColFlt.FillWeight = 1.0!
        Me.ColFlt.HeaderText = "-"
        Me.ColFlt.MinimumWidth = 26
        Me.ColFlt.Name = "ColFlt"
        Me.ColFlt.Width = 26
        '
        'ColLay
        '
        Me.ColLay.FillWeight = 1.0!
        Me.ColLay.HeaderText = "Layer"
        Me.ColLay.MinimumWidth = 50
        Me.ColLay.Name = "ColLay"
        Me.ColLay.Width = 50
        '
        'ColCol
        '
        Me.ColCol.FillWeight = 1.0!
        Me.ColCol.HeaderText = "Color"
        Me.ColCol.MinimumWidth = 50
        Me.ColCol.Name = "ColCol"
        Me.ColCol.Width = 50
        '
        'ColLtp
        '
        Me.ColLtp.FillWeight = 1.0!
        Me.ColLtp.HeaderText = "Linetype"
        Me.ColLtp.MinimumWidth = 50
        Me.ColLtp.Name = "ColLtp"
        Me.ColLtp.Width = 50
        '
        'ColDes
        '
        Me.ColDes.FillWeight = 1.0!
        Me.ColDes.HeaderText = "Description"
        Me.ColDes.MinimumWidth = 50
        Me.ColDes.Name = "ColDes"
        Me.ColDes.Width = 50
        '
        'StaStr
        '
        Me.StaStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AdcFil})
        Me.StaStr.Location = New System.Drawing.Point(6, 228)
        Me.StaStr.Name = "StaStr"
        Me.StaStr.Size = New System.Drawing.Size(543, 22)
        Me.StaStr.SizingGrip = False
        '
        'AdcFil
        '
        Me.AdcFil.Name = "AdcFil"
        Me.AdcFil.Size = New System.Drawing.Size(528, 17)
        Me.AdcFil.Spring = True
        Me.AdcFil.Text = "..."
        Me.AdcFil.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ConBar
        '
        Me.ConBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ConBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrNew, Me.TbrOpn, Me.TbrSav, Me.TbrPrt, Me.SepOne, Me.TbrAll, Me.TbrNon, Me.SepTwo, Me.TbrAdd, Me.TbrIns, Me.TbrDel, Me.TbrMup, Me.TbrMdn, Me.TbrSrt, Me.SepThr, Me.TbrCut, Me.TbrCpy, Me.TbrPst, Me.SepFou, Me.TbrTbl, Me.TbrExl, Me.TbrWrd})
        Me.ConBar.Location = New System.Drawing.Point(6, 16)
        Me.ConBar.Name = "ConBar"
        Me.ConBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.ConBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ConBar.Size = New System.Drawing.Size(543, 26)
        '
        'TbrNew
        '
        Me.TbrNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrNew.Image = Global.TorneTix.My.Resources.Resources.NEW_DK
        Me.TbrNew.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrNew.Name = "TbrNew"
        Me.TbrNew.Size = New System.Drawing.Size(23, 20)
        Me.TbrNew.Tag = "NEW"
        Me.TbrNew.Text = "New"
        '
        'TbrOpn
        '
        Me.TbrOpn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrOpn.Image = Global.TorneTix.My.Resources.Resources.OPEN_DK
        Me.TbrOpn.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrOpn.Name = "TbrOpn"
        Me.TbrOpn.Size = New System.Drawing.Size(23, 20)
        Me.TbrOpn.Tag = "OPEN"
        Me.TbrOpn.Text = "Open"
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
        'TbrPrt
        '
        Me.TbrPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPrt.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.TbrPrt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrPrt.Name = "TbrPrt"
        Me.TbrPrt.Size = New System.Drawing.Size(23, 20)
        Me.TbrPrt.Tag = "PRINT"
        Me.TbrPrt.Text = "Display in Browser"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 23)
        '
        'TbrAll
        '
        Me.TbrAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.TbrAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrAll.Name = "TbrAll"
        Me.TbrAll.Size = New System.Drawing.Size(23, 20)
        Me.TbrAll.Tag = "CHECK1"
        Me.TbrAll.Text = "Check All"
        '
        'TbrNon
        '
        Me.TbrNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.TbrNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrNon.Name = "TbrNon"
        Me.TbrNon.Size = New System.Drawing.Size(23, 20)
        Me.TbrNon.Tag = "CHECK0"
        Me.TbrNon.Text = "Uncheck All"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 23)
        '
        'TbrAdd
        '
        Me.TbrAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrAdd.Image = Global.TorneTix.My.Resources.Resources.ROWADDBOT_DK
        Me.TbrAdd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrAdd.Name = "TbrAdd"
        Me.TbrAdd.Size = New System.Drawing.Size(23, 20)
        Me.TbrAdd.Tag = "ROWADDBOT"
        Me.TbrAdd.Text = "Add Row"
        '
        'TbrIns
        '
        Me.TbrIns.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrIns.Image = Global.TorneTix.My.Resources.Resources.ROWINSMID_DK
        Me.TbrIns.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrIns.Name = "TbrIns"
        Me.TbrIns.Size = New System.Drawing.Size(23, 20)
        Me.TbrIns.Tag = "ROWINSMID"
        Me.TbrIns.Text = "Insert Row"
        '
        'TbrDel
        '
        Me.TbrDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrDel.Image = Global.TorneTix.My.Resources.Resources.ROWDELBOT_DK
        Me.TbrDel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrDel.Name = "TbrDel"
        Me.TbrDel.Size = New System.Drawing.Size(23, 20)
        Me.TbrDel.Tag = "ROWDELBOT"
        Me.TbrDel.Text = "Delete Row"
        '
        'TbrMup
        '
        Me.TbrMup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrMup.Image = Global.TorneTix.My.Resources.Resources.ROWMOVUPP_DK
        Me.TbrMup.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrMup.Name = "TbrMup"
        Me.TbrMup.Size = New System.Drawing.Size(23, 20)
        Me.TbrMup.Tag = "ROWMOVUPP"
        Me.TbrMup.Text = "Move Up"
        '
        'TbrMdn
        '
        Me.TbrMdn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrMdn.Image = Global.TorneTix.My.Resources.Resources.ROWMOVDNN_DK
        Me.TbrMdn.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrMdn.Name = "TbrMdn"
        Me.TbrMdn.Size = New System.Drawing.Size(23, 20)
        Me.TbrMdn.Tag = "ROWMOVDNN"
        Me.TbrMdn.Text = "Move Down"
        '
        'TbrSrt
        '
        Me.TbrSrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSrt.Image = Global.TorneTix.My.Resources.Resources.SORTASC_DK
        Me.TbrSrt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrSrt.Name = "TbrSrt"
        Me.TbrSrt.Size = New System.Drawing.Size(23, 20)
        Me.TbrSrt.Tag = "SORTASC"
        Me.TbrSrt.Text = "Sort"
        '
        'SepThr
        '
        Me.SepThr.Name = "SepThr"
        Me.SepThr.Size = New System.Drawing.Size(6, 23)
        '
        'TbrCut
        '
        Me.TbrCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCut.Image = Global.TorneTix.My.Resources.Resources.CUT_DK
        Me.TbrCut.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrCut.Name = "TbrCut"
        Me.TbrCut.Size = New System.Drawing.Size(23, 20)
        Me.TbrCut.Tag = "CUT"
        Me.TbrCut.Text = "Cut"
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
        'TbrPst
        '
        Me.TbrPst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPst.Image = Global.TorneTix.My.Resources.Resources.PASTE_DK
        Me.TbrPst.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrPst.Name = "TbrPst"
        Me.TbrPst.Size = New System.Drawing.Size(23, 20)
        Me.TbrPst.Tag = "PASTE"
        Me.TbrPst.Text = "Paste"
        '
        'SepFou
        '
        Me.SepFou.Name = "SepFou"
        Me.SepFou.Size = New System.Drawing.Size(6, 23)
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
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 3)
        Me.FrmLyo.Controls.Add(Me.PtsFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.OptFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.ConFrm, 0, 2)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(561, 445)
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(134, 415)
        Me.BtnLyo.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(292, 30)
        '
        'PntAutoDraw
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(567, 451)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(575, 425)
        Me.Name = "PntAutoDraw"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Point AutoDraw"
        Me.OptFrm.ResumeLayout(False)
        Me.OptLyo.ResumeLayout(False)
        Me.OptLyo.PerformLayout()
        Me.PtsFrm.ResumeLayout(False)
        Me.PtsFrm.PerformLayout()
        Me.PtsLyo.ResumeLayout(False)
        Me.PtsLyo.PerformLayout()
        Me.ConFrm.ResumeLayout(False)
        Me.ConFrm.PerformLayout()
        Me.StaStr.ResumeLayout(False)
        Me.StaStr.PerformLayout()
        Me.ConBar.ResumeLayout(False)
        Me.ConBar.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents OptFrm As System.Windows.Forms.GroupBox

    Public WithEvents DelOld As CheckBox
    Public WithEvents FltAll As CheckBox
    Public WithEvents MidOrd As TextBox
    Public WithEvents SplSeg As TextBox
    Public WithEvents SplWgt As TextBox
    Public WithEvents MidLab As Label
    Public WithEvents SegLab As Label
    Public WithEvents WgtLab As Label
    Public WithEvents PtsFrm As GroupBox
    Public WithEvents Accept As Button
    Public WithEvents Cancel As Button
    Public WithEvents ShoHlp As Button
    Public WithEvents ConFrm As GroupBox
    Friend WithEvents WrkGrd As DataGridView
    Friend WithEvents ConBar As ToolStrip
    Friend WithEvents TbrPrt As ToolStripButton
    Friend WithEvents SepOne As ToolStripSeparator
    Friend WithEvents TbrAdd As ToolStripButton
    Friend WithEvents TbrIns As ToolStripButton
    Friend WithEvents TbrDel As ToolStripButton
    Friend WithEvents TbrMup As ToolStripButton
    Friend WithEvents TbrMdn As ToolStripButton
    Friend WithEvents TbrSrt As ToolStripButton
    Friend WithEvents SepThr As ToolStripSeparator
    Friend WithEvents TbrCut As ToolStripButton
    Friend WithEvents TbrCpy As ToolStripButton
    Friend WithEvents TbrPst As ToolStripButton
    Friend WithEvents SepFou As ToolStripSeparator
    Friend WithEvents TbrTbl As ToolStripButton
    Friend WithEvents TbrWrd As ToolStripButton
    Friend WithEvents TbrExl As ToolStripButton
    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents BtnLyo As TableLayoutPanel
    Friend WithEvents TbrNew As ToolStripButton
    Friend WithEvents TbrOpn As ToolStripButton
    Friend WithEvents TbrSav As ToolStripButton
    Friend WithEvents TbrAll As ToolStripButton
    Friend WithEvents TbrNon As ToolStripButton
    Friend WithEvents SepTwo As ToolStripSeparator
    Friend WithEvents OptLyo As TableLayoutPanel
    Friend WithEvents PtsLyo As TableLayoutPanel
    Public WithEvents SvySel As Button
    Public WithEvents SvyFil As TextBox
    Public WithEvents OptFil As RadioButton
    Public WithEvents OptGrp As RadioButton
    Public WithEvents PrcMth As ComboBox
    Public WithEvents PrcLab As Label
    Friend WithEvents GrpLst As ComboBox
    Public WithEvents GrpTmp As Button
    Friend WithEvents StaStr As StatusStrip
    Friend WithEvents AdcFil As ToolStripStatusLabel
    Friend WithEvents ColTog As DataGridViewCheckBoxColumn
    Friend WithEvents ColCod As DataGridViewTextBoxColumn
    Friend WithEvents ColSym As DataGridViewTextBoxColumn
    Friend WithEvents ColScl As DataGridViewTextBoxColumn
    Friend WithEvents ColDrw As DataGridViewComboBoxColumn
    Friend WithEvents ColCls As DataGridViewComboBoxColumn
    Friend WithEvents ColFlt As DataGridViewCheckBoxColumn
    Friend WithEvents ColLay As DataGridViewTextBoxColumn
    Friend WithEvents ColCol As DataGridViewTextBoxColumn
    Friend WithEvents ColLtp As DataGridViewTextBoxColumn
    Friend WithEvents ColDes As DataGridViewTextBoxColumn
End Class
