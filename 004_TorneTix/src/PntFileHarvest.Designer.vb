<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PntFileHarvest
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PntFileHarvest))
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.SrcFrm = New System.Windows.Forms.GroupBox()
        Me.SrcTab = New DotNetSupp.TabControlX()
        Me.TabPth = New System.Windows.Forms.TabPage()
        Me.ExtLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TopLbl = New System.Windows.Forms.Label()
        Me.TopFol = New System.Windows.Forms.TextBox()
        Me.ExtBar = New System.Windows.Forms.ToolStrip()
        Me.ExtAll = New System.Windows.Forms.ToolStripButton()
        Me.ExtNon = New System.Windows.Forms.ToolStripButton()
        Me.ExtLbl = New System.Windows.Forms.Label()
        Me.ExtLst = New System.Windows.Forms.CheckedListBox()
        Me.TopSel = New System.Windows.Forms.Button()
        Me.TabExt = New System.Windows.Forms.TabPage()
        Me.FilLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FilSel = New System.Windows.Forms.Button()
        Me.FilLbl = New System.Windows.Forms.Label()
        Me.FilLst = New System.Windows.Forms.ListBox()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TarFrm = New System.Windows.Forms.GroupBox()
        Me.TarLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TarSel = New System.Windows.Forms.Button()
        Me.TarRun = New System.Windows.Forms.CheckBox()
        Me.TarLbl = New System.Windows.Forms.Label()
        Me.TarCsv = New System.Windows.Forms.RadioButton()
        Me.TarPan = New System.Windows.Forms.Panel()
        Me.TarFil = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TarRep = New System.Windows.Forms.RadioButton()
        Me.TarSys = New System.Windows.Forms.TextBox()
        Me.TarKml = New System.Windows.Forms.RadioButton()
        Me.TarSta = New System.Windows.Forms.RadioButton()
        Me.TarGet = New System.Windows.Forms.Button()
        Me.SrcFrm.SuspendLayout()
        Me.SrcTab.SuspendLayout()
        Me.TabPth.SuspendLayout()
        Me.ExtLyo.SuspendLayout()
        Me.ExtBar.SuspendLayout()
        Me.TabExt.SuspendLayout()
        Me.FilLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.TarFrm.SuspendLayout()
        Me.TarLyo.SuspendLayout()
        Me.TarPan.SuspendLayout()
        Me.SuspendLayout()
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.Location = New System.Drawing.Point(147, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(66, 24)
        Me.ShoHlp.Text = "Help ..."
        '
        'Accept
        '
        Me.Accept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.AutoSize = True
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(66, 24)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(75, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(66, 24)
        Me.Cancel.Text = "Cancel"
        '
        'SrcFrm
        '
        Me.SrcFrm.AutoSize = True
        Me.SrcFrm.Controls.Add(Me.SrcTab)
        Me.SrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcFrm.Location = New System.Drawing.Point(3, 3)
        Me.SrcFrm.Name = "SrcFrm"
        Me.SrcFrm.Size = New System.Drawing.Size(415, 255)
        Me.SrcFrm.Text = "Source Files"
        '
        'SrcTab
        '
        Me.SrcTab.Controls.Add(Me.TabPth)
        Me.SrcTab.Controls.Add(Me.TabExt)
        Me.SrcTab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcTab.Location = New System.Drawing.Point(3, 16)
        Me.SrcTab.Name = "SrcTab"
        Me.SrcTab.SelectedIndex = 0
        Me.SrcTab.Size = New System.Drawing.Size(409, 236)
        '
        'TabPth
        '
        Me.TabPth.BackColor = System.Drawing.SystemColors.Control
        Me.TabPth.Controls.Add(Me.ExtLyo)
        Me.TabPth.Location = New System.Drawing.Point(4, 25)
        Me.TabPth.Name = "TabPth"
        Me.TabPth.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPth.Size = New System.Drawing.Size(401, 207)
        Me.TabPth.Text = "Starting Path"
        '
        'ExtLyo
        '
        Me.ExtLyo.ColumnCount = 3
        Me.ExtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ExtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ExtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ExtLyo.Controls.Add(Me.TopLbl, 0, 0)
        Me.ExtLyo.Controls.Add(Me.TopFol, 1, 0)
        Me.ExtLyo.Controls.Add(Me.ExtBar, 2, 1)
        Me.ExtLyo.Controls.Add(Me.ExtLbl, 0, 1)
        Me.ExtLyo.Controls.Add(Me.ExtLst, 1, 1)
        Me.ExtLyo.Controls.Add(Me.TopSel, 2, 0)
        Me.ExtLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtLyo.Location = New System.Drawing.Point(3, 3)
        Me.ExtLyo.Name = "ExtLyo"
        Me.ExtLyo.RowCount = 2
        Me.ExtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ExtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ExtLyo.Size = New System.Drawing.Size(395, 201)
        '
        'TopLbl
        '
        Me.TopLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TopLbl.AutoSize = True
        Me.TopLbl.Location = New System.Drawing.Point(3, 7)
        Me.TopLbl.Name = "TopLbl"
        Me.TopLbl.Size = New System.Drawing.Size(61, 13)
        Me.TopLbl.Text = "Top Folder:"
        Me.TopLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TopFol
        '
        Me.TopFol.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TopFol.Location = New System.Drawing.Point(70, 3)
        Me.TopFol.Name = "TopFol"
        Me.TopFol.ReadOnly = True
        Me.TopFol.Size = New System.Drawing.Size(295, 20)
        '
        'ExtBar
        '
        Me.ExtBar.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ExtBar.Dock = System.Windows.Forms.DockStyle.None
        Me.ExtBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ExtBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExtAll, Me.ExtNon})
        Me.ExtBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ExtBar.Location = New System.Drawing.Point(369, 27)
        Me.ExtBar.Name = "ExtBar"
        Me.ExtBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ExtBar.Size = New System.Drawing.Size(24, 48)
        '
        'ExtAll
        '
        Me.ExtAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExtAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.ExtAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ExtAll.Name = "ExtAll"
        Me.ExtAll.Size = New System.Drawing.Size(22, 20)
        Me.ExtAll.Tag = "CHECK1"
        Me.ExtAll.Text = "Select All"
        '
        'ExtNon
        '
        Me.ExtNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExtNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.ExtNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ExtNon.Name = "ExtNon"
        Me.ExtNon.Size = New System.Drawing.Size(22, 20)
        Me.ExtNon.Tag = "CHECK0"
        Me.ExtNon.Text = "Clear All"
        '
        'ExtLbl
        '
        Me.ExtLbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExtLbl.AutoSize = True
        Me.ExtLbl.Location = New System.Drawing.Point(3, 30)
        Me.ExtLbl.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ExtLbl.Name = "ExtLbl"
        Me.ExtLbl.Size = New System.Drawing.Size(61, 13)
        Me.ExtLbl.Text = "Extensions:"
        Me.ExtLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ExtLst
        '
        Me.ExtLst.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExtLst.FormattingEnabled = True
        Me.ExtLst.Location = New System.Drawing.Point(70, 30)
        Me.ExtLst.Name = "ExtLst"
        Me.ExtLst.Size = New System.Drawing.Size(295, 154)
        '
        'TopSel
        '
        Me.TopSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TopSel.Location = New System.Drawing.Point(371, 3)
        Me.TopSel.Name = "TopSel"
        Me.TopSel.Size = New System.Drawing.Size(21, 21)
        Me.TopSel.Text = "..."
        '
        'TabExt
        '
        Me.TabExt.BackColor = System.Drawing.SystemColors.Control
        Me.TabExt.Controls.Add(Me.FilLyo)
        Me.TabExt.Location = New System.Drawing.Point(4, 25)
        Me.TabExt.Name = "TabExt"
        Me.TabExt.Padding = New System.Windows.Forms.Padding(3)
        Me.TabExt.Size = New System.Drawing.Size(401, 207)
        Me.TabExt.Text = "Selected Files"
        '
        'FilLyo
        '
        Me.FilLyo.ColumnCount = 3
        Me.FilLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FilLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FilLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FilLyo.Controls.Add(Me.FilSel, 2, 0)
        Me.FilLyo.Controls.Add(Me.FilLbl, 0, 0)
        Me.FilLyo.Controls.Add(Me.FilLst, 1, 0)
        Me.FilLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilLyo.Location = New System.Drawing.Point(3, 3)
        Me.FilLyo.Name = "FilLyo"
        Me.FilLyo.RowCount = 1
        Me.FilLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FilLyo.Size = New System.Drawing.Size(395, 201)
        '
        'FilSel
        '
        Me.FilSel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilSel.Location = New System.Drawing.Point(369, 3)
        Me.FilSel.Name = "FilSel"
        Me.FilSel.Size = New System.Drawing.Size(23, 21)
        Me.FilSel.Text = "..."
        '
        'FilLbl
        '
        Me.FilLbl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilLbl.AutoSize = True
        Me.FilLbl.Location = New System.Drawing.Point(3, 5)
        Me.FilLbl.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.FilLbl.Name = "FilLbl"
        Me.FilLbl.Size = New System.Drawing.Size(45, 13)
        Me.FilLbl.Text = "File List:"
        Me.FilLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FilLst
        '
        Me.FilLst.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilLst.FormattingEnabled = True
        Me.FilLst.Location = New System.Drawing.Point(54, 3)
        Me.FilLst.Name = "FilLst"
        Me.FilLst.Size = New System.Drawing.Size(309, 186)
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnLyo.AutoSize = True
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(102, 430)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(216, 30)
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.TarFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.SrcFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(421, 463)
        '
        'TarFrm
        '
        Me.TarFrm.AutoSize = True
        Me.TarFrm.Controls.Add(Me.TarLyo)
        Me.TarFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TarFrm.Location = New System.Drawing.Point(3, 264)
        Me.TarFrm.Name = "TarFrm"
        Me.TarFrm.Size = New System.Drawing.Size(415, 160)
        Me.TarFrm.Text = "Target File"
        '
        'TarLyo
        '
        Me.TarLyo.AutoSize = True
        Me.TarLyo.ColumnCount = 6
        Me.TarLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TarLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TarLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TarLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TarLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TarLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TarLyo.Controls.Add(Me.Label1, 0, 4)
        Me.TarLyo.Controls.Add(Me.TarSel, 5, 4)
        Me.TarLyo.Controls.Add(Me.TarRun, 0, 5)
        Me.TarLyo.Controls.Add(Me.TarLbl, 1, 2)
        Me.TarLyo.Controls.Add(Me.TarCsv, 0, 0)
        Me.TarLyo.Controls.Add(Me.TarPan, 2, 4)
        Me.TarLyo.Controls.Add(Me.Label2, 0, 3)
        Me.TarLyo.Controls.Add(Me.TarRep, 4, 0)
        Me.TarLyo.Controls.Add(Me.TarSys, 2, 2)
        Me.TarLyo.Controls.Add(Me.TarKml, 0, 1)
        Me.TarLyo.Controls.Add(Me.TarSta, 4, 1)
        Me.TarLyo.Controls.Add(Me.TarGet, 3, 2)
        Me.TarLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TarLyo.Location = New System.Drawing.Point(3, 16)
        Me.TarLyo.Name = "TarLyo"
        Me.TarLyo.RowCount = 6
        Me.TarLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TarLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TarLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TarLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 6.0!))
        Me.TarLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TarLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TarLyo.Size = New System.Drawing.Size(409, 141)
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.TarLyo.SetColumnSpan(Me.Label1, 2)
        Me.Label1.Location = New System.Drawing.Point(18, 78)
        Me.Label1.Margin = New System.Windows.Forms.Padding(1, 3, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 13)
        Me.Label1.Text = "Output:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TarSel
        '
        Me.TarSel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarSel.Location = New System.Drawing.Point(384, 78)
        Me.TarSel.Name = "TarSel"
        Me.TarSel.Size = New System.Drawing.Size(22, 21)
        Me.TarSel.Text = "..."
        '
        'TarRun
        '
        Me.TarRun.AutoSize = True
        Me.TarLyo.SetColumnSpan(Me.TarRun, 6)
        Me.TarRun.Location = New System.Drawing.Point(3, 122)
        Me.TarRun.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TarRun.Name = "TarRun"
        Me.TarRun.Size = New System.Drawing.Size(275, 17)
        Me.TarRun.Text = "Open Target File in Default Application After Creation"
        '
        'TarLbl
        '
        Me.TarLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TarLbl.AutoSize = True
        Me.TarLbl.Location = New System.Drawing.Point(16, 49)
        Me.TarLbl.Margin = New System.Windows.Forms.Padding(1, 0, 2, 0)
        Me.TarLbl.Name = "TarLbl"
        Me.TarLbl.Size = New System.Drawing.Size(44, 13)
        Me.TarLbl.Text = "System:"
        Me.TarLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TarCsv
        '
        Me.TarCsv.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TarCsv.AutoSize = True
        Me.TarLyo.SetColumnSpan(Me.TarCsv, 3)
        Me.TarCsv.Location = New System.Drawing.Point(3, 2)
        Me.TarCsv.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TarCsv.Name = "TarCsv"
        Me.TarCsv.Size = New System.Drawing.Size(137, 17)
        Me.TarCsv.Text = "Comma Separated Ascii"
        '
        'TarPan
        '
        Me.TarPan.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarLyo.SetColumnSpan(Me.TarPan, 3)
        Me.TarPan.Controls.Add(Me.TarFil)
        Me.TarPan.Location = New System.Drawing.Point(65, 78)
        Me.TarPan.Name = "TarPan"
        Me.TarPan.Size = New System.Drawing.Size(313, 39)
        '
        'TarFil
        '
        Me.TarFil.AcceptsReturn = True
        Me.TarFil.BackColor = System.Drawing.SystemColors.Window
        Me.TarFil.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TarFil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TarFil.Location = New System.Drawing.Point(0, 0)
        Me.TarFil.MaxLength = 0
        Me.TarFil.MinimumSize = New System.Drawing.Size(21, 21)
        Me.TarFil.Multiline = True
        Me.TarFil.Name = "TarFil"
        Me.TarFil.ReadOnly = True
        Me.TarFil.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TarFil.Size = New System.Drawing.Size(313, 39)
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TarLyo.SetColumnSpan(Me.Label2, 6)
        Me.Label2.Location = New System.Drawing.Point(3, 69)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(403, 6)
        '
        'TarRep
        '
        Me.TarRep.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TarRep.AutoSize = True
        Me.TarRep.Location = New System.Drawing.Point(238, 2)
        Me.TarRep.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TarRep.Name = "TarRep"
        Me.TarRep.Size = New System.Drawing.Size(114, 17)
        Me.TarRep.Text = "Point Detail Report"
        '
        'TarSys
        '
        Me.TarSys.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarSys.Location = New System.Drawing.Point(65, 45)
        Me.TarSys.Name = "TarSys"
        Me.TarSys.Size = New System.Drawing.Size(140, 20)
        '
        'TarKml
        '
        Me.TarKml.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TarKml.AutoSize = True
        Me.TarLyo.SetColumnSpan(Me.TarKml, 3)
        Me.TarKml.Location = New System.Drawing.Point(3, 23)
        Me.TarKml.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TarKml.Name = "TarKml"
        Me.TarKml.Size = New System.Drawing.Size(153, 17)
        Me.TarKml.Text = "Keyhole Markup Language"
        '
        'TarSta
        '
        Me.TarSta.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TarSta.AutoSize = True
        Me.TarSta.Location = New System.Drawing.Point(238, 23)
        Me.TarSta.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TarSta.Name = "TarSta"
        Me.TarSta.Size = New System.Drawing.Size(140, 17)
        Me.TarSta.Text = "Status (Used/Unused) Report"
        '
        'TarGet
        '
        Me.TarGet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarGet.Location = New System.Drawing.Point(211, 45)
        Me.TarGet.Name = "TarGet"
        Me.TarGet.Size = New System.Drawing.Size(21, 21)
        Me.TarGet.Text = "..."
        '
        'PntFileHarvest
        '
        Me.AcceptButton = Me.Accept
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(427, 466)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(435, 400)
        Me.Name = "PntFileHarvest"
        Me.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Point Harvest"
        Me.SrcFrm.ResumeLayout(False)
        Me.SrcTab.ResumeLayout(False)
        Me.TabPth.ResumeLayout(False)
        Me.ExtLyo.ResumeLayout(False)
        Me.ExtLyo.PerformLayout()
        Me.ExtBar.ResumeLayout(False)
        Me.ExtBar.PerformLayout()
        Me.TabExt.ResumeLayout(False)
        Me.FilLyo.ResumeLayout(False)
        Me.FilLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.BtnLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.TarFrm.ResumeLayout(False)
        Me.TarFrm.PerformLayout()
        Me.TarLyo.ResumeLayout(False)
        Me.TarLyo.PerformLayout()
        Me.TarPan.ResumeLayout(False)
        Me.TarPan.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents SrcFrm As System.Windows.Forms.GroupBox
    Public WithEvents FilSel As System.Windows.Forms.Button
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TopFol As System.Windows.Forms.TextBox
    Public WithEvents FilLbl As System.Windows.Forms.Label
    Public WithEvents TopSel As System.Windows.Forms.Button
    Public WithEvents ExtLbl As System.Windows.Forms.Label
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ExtLst As System.Windows.Forms.CheckedListBox
    Public WithEvents TopLbl As System.Windows.Forms.Label
    Friend WithEvents ExtBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ExtAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExtNon As System.Windows.Forms.ToolStripButton
    Public WithEvents TarFrm As System.Windows.Forms.GroupBox
    Friend WithEvents TarLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents TarSel As System.Windows.Forms.Button
    Public WithEvents TarFil As System.Windows.Forms.TextBox
    Friend WithEvents FilLst As System.Windows.Forms.ListBox
    Friend WithEvents TarPan As System.Windows.Forms.Panel
    Friend WithEvents TarKml As System.Windows.Forms.RadioButton
    Friend WithEvents TarCsv As System.Windows.Forms.RadioButton
    Public WithEvents TarLbl As System.Windows.Forms.Label
    Friend WithEvents TarSys As System.Windows.Forms.TextBox
    Public WithEvents TarGet As System.Windows.Forms.Button
    Friend WithEvents TarRun As System.Windows.Forms.CheckBox
    Friend WithEvents TabPth As System.Windows.Forms.TabPage
    Friend WithEvents TabExt As System.Windows.Forms.TabPage
    Friend WithEvents ExtLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FilLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TarRep As System.Windows.Forms.RadioButton
    Friend WithEvents TarSta As System.Windows.Forms.RadioButton
    Friend WithEvents SrcTab As DotNetSupp.TabControlX
End Class
