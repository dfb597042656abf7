<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SurCatchReport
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.VerSpl = New System.Windows.Forms.SplitContainer()
        Me.HorSpl = New System.Windows.Forms.SplitContainer()
        Me.LftLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ParBar = New System.Windows.Forms.ToolStrip()
        Me.ParAll = New System.Windows.Forms.ToolStripButton()
        Me.ParNon = New System.Windows.Forms.ToolStripButton()
        Me.ParOne = New System.Windows.Forms.ToolStripSeparator()
        Me.CatGen = New System.Windows.Forms.ToolStripButton()
        Me.CatLst = New System.Windows.Forms.ListBox()
        Me.FldLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SubTot = New System.Windows.Forms.CheckBox()
        Me.FldGrd = New System.Windows.Forms.DataGridView()
        Me.FldBar = New System.Windows.Forms.ToolStrip()
        Me.FldTop = New System.Windows.Forms.ToolStripButton()
        Me.FldUpp = New System.Windows.Forms.ToolStripButton()
        Me.FldDnn = New System.Windows.Forms.ToolStripButton()
        Me.FldBot = New System.Windows.Forms.ToolStripButton()
        Me.RgtLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TopBar = New System.Windows.Forms.ToolStrip()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.TbrExp = New System.Windows.Forms.ToolStripButton()
        Me.TbrBro = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrMtx = New System.Windows.Forms.ToolStripButton()
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.HtmBdr = New System.Windows.Forms.ToolStripButton()
        Me.HtmFnt = New System.Windows.Forms.ToolStripComboBox()
        Me.HtmSiz = New System.Windows.Forms.ToolStripComboBox()
        Me.HtmPad = New System.Windows.Forms.ToolStripComboBox()
        Me.SepThr = New System.Windows.Forms.ToolStripSeparator()
        Me.NumDec = New System.Windows.Forms.ToolStripComboBox()
        Me.UseCom = New System.Windows.Forms.ToolStripButton()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.WebPan = New System.Windows.Forms.Panel()
        Me.WebWin = New System.Windows.Forms.WebBrowser()
        Me.StaStr = New System.Windows.Forms.StatusStrip()
        Me.StaLab = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TooTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.FldKey = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FldTog = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.FldHdr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VerSpl.Panel1.SuspendLayout()
        Me.VerSpl.Panel2.SuspendLayout()
        Me.VerSpl.SuspendLayout()
        Me.HorSpl.Panel1.SuspendLayout()
        Me.HorSpl.Panel2.SuspendLayout()
        Me.HorSpl.SuspendLayout()
        Me.LftLyo.SuspendLayout()
        Me.ParBar.SuspendLayout()
        Me.FldLyo.SuspendLayout()
        Me.FldBar.SuspendLayout()
        Me.RgtLyo.SuspendLayout()
        Me.TopBar.SuspendLayout()
        Me.WebPan.SuspendLayout()
        Me.StaStr.SuspendLayout()
        Me.SuspendLayout()
        '
        'VerSpl
        '
        Me.VerSpl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VerSpl.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.VerSpl.Location = New System.Drawing.Point(3, 0)
        Me.VerSpl.Name = "VerSpl"
        '
        'VerSpl.Panel1
        '
        Me.VerSpl.Panel1.Controls.Add(Me.HorSpl)
        '
        'VerSpl.Panel2
        '
        Me.VerSpl.Panel2.Controls.Add(Me.RgtLyo)
        Me.VerSpl.Panel2.Padding = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.VerSpl.Size = New System.Drawing.Size(801, 552)
        Me.VerSpl.SplitterDistance = 188
        '
        'HorSpl
        '
        Me.HorSpl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HorSpl.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.HorSpl.Location = New System.Drawing.Point(0, 0)
        Me.HorSpl.Name = "HorSpl"
        Me.HorSpl.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'HorSpl.Panel1
        '
        Me.HorSpl.Panel1.Controls.Add(Me.LftLyo)
        '
        'HorSpl.Panel2
        '
        Me.HorSpl.Panel2.Controls.Add(Me.FldLyo)
        Me.HorSpl.Size = New System.Drawing.Size(188, 552)
        Me.HorSpl.SplitterDistance = 175
        '
        'LftLyo
        '
        Me.LftLyo.ColumnCount = 1
        Me.LftLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LftLyo.Controls.Add(Me.ParBar, 0, 0)
        Me.LftLyo.Controls.Add(Me.CatLst, 0, 1)
        Me.LftLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LftLyo.Location = New System.Drawing.Point(0, 0)
        Me.LftLyo.Name = "LftLyo"
        Me.LftLyo.RowCount = 2
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.LftLyo.Size = New System.Drawing.Size(188, 175)
        '
        'ParBar
        '
        Me.ParBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ParBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ParAll, Me.ParNon, Me.ParOne, Me.CatGen})
        Me.ParBar.Location = New System.Drawing.Point(2, 2)
        Me.ParBar.Margin = New System.Windows.Forms.Padding(2, 2, 0, 0)
        Me.ParBar.Name = "ParBar"
        Me.ParBar.Padding = New System.Windows.Forms.Padding(0, 1, 1, 3)
        Me.ParBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ParBar.Size = New System.Drawing.Size(186, 27)
        '
        'ParAll
        '
        Me.ParAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ParAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.ParAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ParAll.Name = "ParAll"
        Me.ParAll.Size = New System.Drawing.Size(23, 20)
        Me.ParAll.Tag = "CHECK1"
        Me.ParAll.Text = "Select All"
        '
        'ParNon
        '
        Me.ParNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ParNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.ParNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ParNon.Name = "ParNon"
        Me.ParNon.Size = New System.Drawing.Size(23, 20)
        Me.ParNon.Tag = "CHECK0"
        Me.ParNon.Text = "Clear All"
        '
        'ParOne
        '
        Me.ParOne.Name = "ParOne"
        Me.ParOne.Size = New System.Drawing.Size(6, 23)
        '
        'CatGen
        '
        Me.CatGen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CatGen.Image = Global.TorneTix.My.Resources.Resources.COG_DK
        Me.CatGen.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CatGen.Name = "CatGen"
        Me.CatGen.Size = New System.Drawing.Size(23, 20)
        Me.CatGen.Tag = "COG"
        Me.CatGen.Text = "Generate Report"
        '
        'CatLst
        '
        Me.CatLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CatLst.FormattingEnabled = True
        Me.CatLst.Location = New System.Drawing.Point(3, 32)
        Me.CatLst.Name = "CatLst"
        Me.CatLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.CatLst.Size = New System.Drawing.Size(182, 140)
        '
        'FldLyo
        '
        Me.FldLyo.ColumnCount = 1
        Me.FldLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FldLyo.Controls.Add(Me.SubTot, 0, 2)
        Me.FldLyo.Controls.Add(Me.FldGrd, 0, 1)
        Me.FldLyo.Controls.Add(Me.FldBar, 0, 0)
        Me.FldLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FldLyo.Location = New System.Drawing.Point(0, 0)
        Me.FldLyo.Margin = New System.Windows.Forms.Padding(0)
        Me.FldLyo.Name = "FldLyo"
        Me.FldLyo.RowCount = 3
        Me.FldLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FldLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FldLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FldLyo.Size = New System.Drawing.Size(188, 373)
        '
        'SubTot
        '
        Me.SubTot.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SubTot.AutoSize = True
        Me.SubTot.Location = New System.Drawing.Point(3, 353)
        Me.SubTot.Name = "SubTot"
        Me.SubTot.Size = New System.Drawing.Size(114, 17)
        Me.SubTot.Text = "SubTotal Numbers"
        '
        'FldGrd
        '
        Me.FldGrd.AllowUserToAddRows = False
        Me.FldGrd.AllowUserToDeleteRows = False
        Me.FldGrd.AllowUserToResizeRows = False
        Me.FldGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FldGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.FldGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.FldGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FldKey, Me.FldTog, Me.FldHdr})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.FldGrd.DefaultCellStyle = DataGridViewCellStyle3
        Me.FldGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FldGrd.Location = New System.Drawing.Point(3, 28)
        Me.FldGrd.MultiSelect = False
        Me.FldGrd.Name = "FldGrd"
        Me.FldGrd.RowHeadersVisible = False
        Me.FldGrd.RowTemplate.Height = 21
        Me.FldGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.FldGrd.Size = New System.Drawing.Size(182, 319)
        '
        'FldBar
        '
        Me.FldBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.FldBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FldTop, Me.FldUpp, Me.FldDnn, Me.FldBot})
        Me.FldBar.Location = New System.Drawing.Point(0, 0)
        Me.FldBar.Name = "FldBar"
        Me.FldBar.Padding = New System.Windows.Forms.Padding(0)
        Me.FldBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.FldBar.Size = New System.Drawing.Size(188, 25)
        '
        'FldTop
        '
        Me.FldTop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FldTop.Image = Global.TorneTix.My.Resources.Resources.ROWMOVTOP_DK
        Me.FldTop.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.FldTop.Name = "FldTop"
        Me.FldTop.Size = New System.Drawing.Size(23, 22)
        Me.FldTop.Tag = "ROWMOVTOP"
        Me.FldTop.Text = "Move to Top"
        '
        'FldUpp
        '
        Me.FldUpp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FldUpp.Image = Global.TorneTix.My.Resources.Resources.ROWMOVUPP_DK
        Me.FldUpp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.FldUpp.Name = "FldUpp"
        Me.FldUpp.Size = New System.Drawing.Size(23, 22)
        Me.FldUpp.Tag = "ROWMOVUPP"
        Me.FldUpp.Text = "Move Up"
        '
        'FldDnn
        '
        Me.FldDnn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FldDnn.Image = Global.TorneTix.My.Resources.Resources.ROWMOVDNN_DK
        Me.FldDnn.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.FldDnn.Name = "FldDnn"
        Me.FldDnn.Size = New System.Drawing.Size(23, 22)
        Me.FldDnn.Tag = "ROWMOVDNN"
        Me.FldDnn.Text = "Move Down"
        '
        'FldBot
        '
        Me.FldBot.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FldBot.Image = Global.TorneTix.My.Resources.Resources.ROWMOVBOT_DK
        Me.FldBot.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.FldBot.Name = "FldBot"
        Me.FldBot.Size = New System.Drawing.Size(23, 22)
        Me.FldBot.Tag = "ROWMOVBOT"
        Me.FldBot.Text = "Move to Bottom"
        '
        'RgtLyo
        '
        Me.RgtLyo.ColumnCount = 1
        Me.RgtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.RgtLyo.Controls.Add(Me.TopBar, 0, 0)
        Me.RgtLyo.Controls.Add(Me.WebPan, 0, 1)
        Me.RgtLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RgtLyo.Location = New System.Drawing.Point(0, 3)
        Me.RgtLyo.Name = "RgtLyo"
        Me.RgtLyo.RowCount = 2
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.RgtLyo.Size = New System.Drawing.Size(606, 546)
        '
        'TopBar
        '
        Me.TopBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TopBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrSav, Me.TbrExp, Me.TbrBro, Me.SepOne, Me.TbrCpy, Me.TbrMtx, Me.TbrTbl, Me.TbrExl, Me.TbrWrd, Me.SepTwo, Me.HtmBdr, Me.HtmFnt, Me.HtmSiz, Me.HtmPad, Me.SepThr, Me.NumDec, Me.UseCom, Me.ShoHlp})
        Me.TopBar.Location = New System.Drawing.Point(0, 0)
        Me.TopBar.Name = "TopBar"
        Me.TopBar.Padding = New System.Windows.Forms.Padding(0, 1, 1, 3)
        Me.TopBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TopBar.Size = New System.Drawing.Size(606, 27)
        '
        'TbrSav
        '
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = Global.TorneTix.My.Resources.Resources.SAVE_DK
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(23, 20)
        Me.TbrSav.Tag = "SAVE"
        Me.TbrSav.Text = "Save to File"
        '
        'TbrExp
        '
        Me.TbrExp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExp.Image = Global.TorneTix.My.Resources.Resources.EXPORT_DK
        Me.TbrExp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrExp.Name = "TbrExp"
        Me.TbrExp.Size = New System.Drawing.Size(23, 20)
        Me.TbrExp.Tag = "EXPORT"
        Me.TbrExp.Text = "Export Data"
        '
        'TbrBro
        '
        Me.TbrBro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrBro.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.TbrBro.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrBro.Name = "TbrBro"
        Me.TbrBro.Size = New System.Drawing.Size(23, 20)
        Me.TbrBro.Tag = "PRINT"
        Me.TbrBro.Text = "Export to Browser"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 23)
        '
        'TbrCpy
        '
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = Global.TorneTix.My.Resources.Resources.COPY_DK
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(23, 20)
        Me.TbrCpy.Tag = "COPY"
        Me.TbrCpy.Text = "Copy to Clipboard"
        '
        'TbrMtx
        '
        Me.TbrMtx.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrMtx.Image = Global.TorneTix.My.Resources.Resources.INSTEXT_DK
        Me.TbrMtx.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrMtx.Name = "TbrMtx"
        Me.TbrMtx.Size = New System.Drawing.Size(23, 20)
        Me.TbrMtx.Tag = "INSTEXT"
        Me.TbrMtx.Text = "Send to AutoCAD"
        '
        'TbrTbl
        '
        Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrTbl.Image = Global.TorneTix.My.Resources.Resources.CAD_DK
        Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrTbl.Name = "TbrTbl"
        Me.TbrTbl.Size = New System.Drawing.Size(23, 20)
        Me.TbrTbl.Tag = "CAD"
        Me.TbrTbl.Text = "Send to AutoCAD Table"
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
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 23)
        '
        'HtmBdr
        '
        Me.HtmBdr.CheckOnClick = True
        Me.HtmBdr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HtmBdr.Image = Global.TorneTix.My.Resources.Resources.GRID_DK
        Me.HtmBdr.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.HtmBdr.Name = "HtmBdr"
        Me.HtmBdr.Size = New System.Drawing.Size(23, 20)
        Me.HtmBdr.Tag = "GRID"
        Me.HtmBdr.Text = "Include Grid Lines"
        '
        'HtmFnt
        '
        Me.HtmFnt.AutoSize = False
        Me.HtmFnt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HtmFnt.Name = "HtmFnt"
        Me.HtmFnt.Size = New System.Drawing.Size(165, 23)
        Me.HtmFnt.ToolTipText = "Font Name"
        '
        'HtmSiz
        '
        Me.HtmSiz.AutoSize = False
        Me.HtmSiz.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HtmSiz.Items.AddRange(New Object() {"1 (8 pt)", "2 (10 pt)", "3 (12 pt)", "4 (14 pt)", "5 (18 pt)", "6 (24 pt)", "7 (36 pt)"})
        Me.HtmSiz.Name = "HtmSiz"
        Me.HtmSiz.Size = New System.Drawing.Size(75, 23)
        Me.HtmSiz.ToolTipText = "Font Size"
        '
        'HtmPad
        '
        Me.HtmPad.AutoSize = False
        Me.HtmPad.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HtmPad.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me.HtmPad.Name = "HtmPad"
        Me.HtmPad.Size = New System.Drawing.Size(39, 23)
        Me.HtmPad.ToolTipText = "Cell Padding"
        '
        'SepThr
        '
        Me.SepThr.Name = "SepThr"
        Me.SepThr.Size = New System.Drawing.Size(6, 23)
        '
        'NumDec
        '
        Me.NumDec.AutoSize = False
        Me.NumDec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NumDec.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8"})
        Me.NumDec.Name = "NumDec"
        Me.NumDec.Size = New System.Drawing.Size(45, 23)
        Me.NumDec.ToolTipText = "Decimal Places"
        '
        'UseCom
        '
        Me.UseCom.Checked = True
        Me.UseCom.CheckOnClick = True
        Me.UseCom.CheckState = System.Windows.Forms.CheckState.Checked
        Me.UseCom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.UseCom.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UseCom.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.UseCom.Name = "UseCom"
        Me.UseCom.Size = New System.Drawing.Size(23, 20)
        Me.UseCom.Text = ","
        Me.UseCom.ToolTipText = "Use Commas"
        '
        'ShoHlp
        '
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = Global.TorneTix.My.Resources.Resources.HELP_DK
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(23, 20)
        Me.ShoHlp.Tag = "HELP"
        Me.ShoHlp.Text = "Help"
        '
        'WebPan
        '
        Me.WebPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.WebPan.Controls.Add(Me.WebWin)
        Me.WebPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebPan.Location = New System.Drawing.Point(3, 30)
        Me.WebPan.Name = "WebPan"
        Me.WebPan.Size = New System.Drawing.Size(600, 513)
        '
        'WebWin
        '
        Me.WebWin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebWin.IsWebBrowserContextMenuEnabled = False
        Me.WebWin.Location = New System.Drawing.Point(0, 0)
        Me.WebWin.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebWin.Name = "WebWin"
        Me.WebWin.Size = New System.Drawing.Size(596, 509)
        '
        'StaStr
        '
        Me.StaStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StaLab})
        Me.StaStr.Location = New System.Drawing.Point(3, 552)
        Me.StaStr.Name = "StaStr"
        Me.StaStr.Size = New System.Drawing.Size(801, 22)
        Me.StaStr.SizingGrip = False
        '
        'StaLab
        '
        Me.StaLab.Name = "StaLab"
        Me.StaLab.Size = New System.Drawing.Size(786, 17)
        Me.StaLab.Spring = True
        Me.StaLab.Text = "..."
        Me.StaLab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FldKey
        '
        Me.FldKey.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.FldKey.DefaultCellStyle = DataGridViewCellStyle2
        Me.FldKey.HeaderText = "Field"
        Me.FldKey.Name = "FldKey"
        Me.FldKey.ReadOnly = True
        Me.FldKey.Width = 54
        '
        'FldTog
        '
        Me.FldTog.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.FldTog.HeaderText = "*"
        Me.FldTog.Name = "FldTog"
        Me.FldTog.Width = 19
        '
        'FldHdr
        '
        Me.FldHdr.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.FldHdr.HeaderText = "Header"
        Me.FldHdr.Name = "FldHdr"
        '
        'SurCatchReport
        '
        Me.ClientSize = New System.Drawing.Size(807, 574)
        Me.Controls.Add(Me.VerSpl)
        Me.Controls.Add(Me.StaStr)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(600, 250)
        Me.Name = "SurCatchReport"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Catchment Report"
        Me.VerSpl.Panel1.ResumeLayout(False)
        Me.VerSpl.Panel2.ResumeLayout(False)
        Me.VerSpl.ResumeLayout(False)
        Me.HorSpl.Panel1.ResumeLayout(False)
        Me.HorSpl.Panel2.ResumeLayout(False)
        Me.HorSpl.ResumeLayout(False)
        Me.LftLyo.ResumeLayout(False)
        Me.LftLyo.PerformLayout()
        Me.ParBar.ResumeLayout(False)
        Me.ParBar.PerformLayout()
        Me.FldLyo.ResumeLayout(False)
        Me.FldLyo.PerformLayout()
        Me.FldBar.ResumeLayout(False)
        Me.FldBar.PerformLayout()
        Me.RgtLyo.ResumeLayout(False)
        Me.RgtLyo.PerformLayout()
        Me.TopBar.ResumeLayout(False)
        Me.TopBar.PerformLayout()
        Me.WebPan.ResumeLayout(False)
        Me.StaStr.ResumeLayout(False)
        Me.StaStr.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents VerSpl As System.Windows.Forms.SplitContainer
    Friend WithEvents LftLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FldGrd As System.Windows.Forms.DataGridView
    Friend WithEvents FldBar As System.Windows.Forms.ToolStrip
    Friend WithEvents FldTop As System.Windows.Forms.ToolStripButton
    Friend WithEvents FldLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CatLst As System.Windows.Forms.ListBox
    Friend WithEvents FldUpp As System.Windows.Forms.ToolStripButton
    Friend WithEvents FldDnn As System.Windows.Forms.ToolStripButton
    Friend WithEvents FldBot As System.Windows.Forms.ToolStripButton
    Friend WithEvents HorSpl As System.Windows.Forms.SplitContainer
    Friend WithEvents ParBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ParAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ParNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents ParOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CatGen As System.Windows.Forms.ToolStripButton
    Friend WithEvents RgtLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents WebPan As System.Windows.Forms.Panel
    Friend WithEvents WebWin As System.Windows.Forms.WebBrowser
    Friend WithEvents TopBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExp As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrBro As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrMtx As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HtmBdr As System.Windows.Forms.ToolStripButton
    Friend WithEvents HtmFnt As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents HtmSiz As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents HtmPad As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents SepThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NumDec As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents UseCom As System.Windows.Forms.ToolStripButton
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents StaStr As System.Windows.Forms.StatusStrip
    Friend WithEvents StaLab As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TooTip As System.Windows.Forms.ToolTip
    Friend WithEvents TbrTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents SubTot As System.Windows.Forms.CheckBox
    Friend WithEvents FldKey As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FldTog As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents FldHdr As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
