<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CivOptions
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SetFrm = New System.Windows.Forms.GroupBox()
        Me.SetLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.DwgWrn = New System.Windows.Forms.CheckBox()
        Me.UseNam = New System.Windows.Forms.CheckBox()
        Me.UseAzi = New System.Windows.Forms.CheckBox()
        Me.DynUpd = New System.Windows.Forms.CheckBox()
        Me.PlnLtp = New System.Windows.Forms.CheckBox()
        Me.TooTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.OthFrm = New System.Windows.Forms.GroupBox()
        Me.OthLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.MidLab = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DecTol = New System.Windows.Forms.NumericUpDown()
        Me.MidOrd = New System.Windows.Forms.NumericUpDown()
        Me.FolFrm = New System.Windows.Forms.GroupBox()
        Me.FolLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LblWeb = New System.Windows.Forms.Label()
        Me.LblSym = New System.Windows.Forms.Label()
        Me.SymFol = New System.Windows.Forms.TextBox()
        Me.SymSel = New System.Windows.Forms.Button()
        Me.WebFol = New System.Windows.Forms.TextBox()
        Me.WebSel = New System.Windows.Forms.Button()
        Me.AliFrm = New System.Windows.Forms.GroupBox()
        Me.AliLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.StaTxt = New System.Windows.Forms.TextBox()
        Me.OfsTxt = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.FmtTxt = New System.Windows.Forms.TextBox()
        Me.SurFrm = New System.Windows.Forms.GroupBox()
        Me.SurLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SurLb1 = New System.Windows.Forms.Label()
        Me.TinMth = New System.Windows.Forms.ComboBox()
        Me.SetFrm.SuspendLayout()
        Me.SetLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.OthFrm.SuspendLayout()
        Me.OthLyo.SuspendLayout()
        Me.FolFrm.SuspendLayout()
        Me.FolLyo.SuspendLayout()
        Me.AliFrm.SuspendLayout()
        Me.AliLyo.SuspendLayout()
        Me.SurFrm.SuspendLayout()
        Me.SurLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'SetFrm
        '
        Me.SetFrm.AutoSize = True
        Me.SetFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SetFrm.Controls.Add(Me.SetLyo)
        Me.SetFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SetFrm.Location = New System.Drawing.Point(3, 3)
        Me.SetFrm.Name = "SetFrm"
        Me.FrmLyo.SetRowSpan(Me.SetFrm, 3)
        Me.SetFrm.Size = New System.Drawing.Size(129, 220)
        Me.SetFrm.Text = "Settings"
        '
        'SetLyo
        '
        Me.SetLyo.AutoSize = True
        Me.SetLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SetLyo.ColumnCount = 1
        Me.SetLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SetLyo.Controls.Add(Me.DwgWrn, 0, 4)
        Me.SetLyo.Controls.Add(Me.UseNam, 0, 3)
        Me.SetLyo.Controls.Add(Me.UseAzi, 0, 1)
        Me.SetLyo.Controls.Add(Me.DynUpd, 0, 0)
        Me.SetLyo.Controls.Add(Me.PlnLtp, 0, 2)
        Me.SetLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SetLyo.Location = New System.Drawing.Point(3, 16)
        Me.SetLyo.Name = "SetLyo"
        Me.SetLyo.RowCount = 5
        Me.SetLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SetLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SetLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SetLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SetLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.SetLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SetLyo.Size = New System.Drawing.Size(123, 201)
        '
        'DwgWrn
        '
        Me.DwgWrn.AutoSize = True
        Me.DwgWrn.Location = New System.Drawing.Point(3, 77)
        Me.DwgWrn.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.DwgWrn.Name = "DwgWrn"
        Me.DwgWrn.Size = New System.Drawing.Size(113, 17)
        Me.DwgWrn.Text = "Drawing Warnings"
        Me.TooTip.SetToolTip(Me.DwgWrn, "If checked on point names will be used instead of point numbers.")
        '
        'UseNam
        '
        Me.UseNam.AutoSize = True
        Me.UseNam.Location = New System.Drawing.Point(3, 58)
        Me.UseNam.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.UseNam.Name = "UseNam"
        Me.UseNam.Size = New System.Drawing.Size(108, 17)
        Me.UseNam.Text = "Use Point Names"
        Me.TooTip.SetToolTip(Me.UseNam, "If checked on point names will be used instead of point numbers.")
        '
        'UseAzi
        '
        Me.UseAzi.AutoSize = True
        Me.UseAzi.Location = New System.Drawing.Point(3, 20)
        Me.UseAzi.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.UseAzi.Name = "UseAzi"
        Me.UseAzi.Size = New System.Drawing.Size(97, 17)
        Me.UseAzi.Text = "North Azimuths"
        Me.TooTip.SetToolTip(Me.UseAzi, "If checked on reports show north azimiths instead of bearings.")
        '
        'DynUpd
        '
        Me.DynUpd.AutoSize = True
        Me.DynUpd.Location = New System.Drawing.Point(3, 1)
        Me.DynUpd.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.DynUpd.Name = "DynUpd"
        Me.DynUpd.Size = New System.Drawing.Size(110, 17)
        Me.DynUpd.Text = "Dynamic Updates"
        Me.TooTip.SetToolTip(Me.DynUpd, "If checked on, updateable objects will change automatically.")
        '
        'PlnLtp
        '
        Me.PlnLtp.AutoSize = True
        Me.PlnLtp.Location = New System.Drawing.Point(3, 39)
        Me.PlnLtp.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.PlnLtp.Name = "PlnLtp"
        Me.PlnLtp.Size = New System.Drawing.Size(117, 17)
        Me.PlnLtp.Text = "Polyline3d Overrule"
        Me.TooTip.SetToolTip(Me.PlnLtp, "If checked will overrule built-in generation allowing 3dPolylines to display line" &
        "types")
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 3
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.SurFrm, 1, 2)
        Me.FrmLyo.Controls.Add(Me.SetFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.FolFrm, 0, 3)
        Me.FrmLyo.Controls.Add(Me.AliFrm, 1, 0)
        Me.FrmLyo.Controls.Add(Me.OthFrm, 1, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(0, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(463, 301)
        '
        'OthFrm
        '
        Me.OthFrm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.OthFrm.AutoSize = True
        Me.OthFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OthFrm.Controls.Add(Me.OthLyo)
        Me.OthFrm.Location = New System.Drawing.Point(138, 76)
        Me.OthFrm.Name = "OthFrm"
        Me.OthFrm.Size = New System.Drawing.Size(263, 71)
        Me.OthFrm.Text = "Other"
        '
        'OthLyo
        '
        Me.OthLyo.AutoSize = True
        Me.OthLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OthLyo.ColumnCount = 2
        Me.OthLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OthLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OthLyo.Controls.Add(Me.MidLab, 0, 0)
        Me.OthLyo.Controls.Add(Me.Label5, 0, 1)
        Me.OthLyo.Controls.Add(Me.DecTol, 1, 1)
        Me.OthLyo.Controls.Add(Me.MidOrd, 1, 0)
        Me.OthLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OthLyo.Location = New System.Drawing.Point(3, 16)
        Me.OthLyo.Name = "OthLyo"
        Me.OthLyo.RowCount = 2
        Me.OthLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OthLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OthLyo.Size = New System.Drawing.Size(257, 52)
        '
        'MidLab
        '
        Me.MidLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MidLab.AutoSize = True
        Me.MidLab.Location = New System.Drawing.Point(17, 6)
        Me.MidLab.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.MidLab.Name = "MidLab"
        Me.MidLab.Size = New System.Drawing.Size(115, 13)
        Me.MidLab.Text = "Curve Middle Ordinate:"
        Me.MidLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(1, 32)
        Me.Label5.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(131, 13)
        Me.Label5.Text = "Points Decimal Tolerance:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DecTol
        '
        Me.DecTol.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DecTol.Location = New System.Drawing.Point(135, 29)
        Me.DecTol.Maximum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.DecTol.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.DecTol.Name = "DecTol"
        Me.DecTol.Size = New System.Drawing.Size(119, 20)
        Me.DecTol.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.DecTol.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'MidOrd
        '
        Me.MidOrd.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MidOrd.DecimalPlaces = 2
        Me.MidOrd.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.MidOrd.Location = New System.Drawing.Point(135, 3)
        Me.MidOrd.Maximum = New Decimal(New Integer() {100, 0, 0, 65536})
        Me.MidOrd.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.MidOrd.Name = "MidOrd"
        Me.MidOrd.Size = New System.Drawing.Size(119, 20)
        Me.MidOrd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.MidOrd.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'FolFrm
        '
        Me.FolFrm.AutoSize = True
        Me.FolFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FrmLyo.SetColumnSpan(Me.FolFrm, 3)
        Me.FolFrm.Controls.Add(Me.FolLyo)
        Me.FolFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolFrm.Location = New System.Drawing.Point(3, 229)
        Me.FolFrm.Name = "FolFrm"
        Me.FolFrm.Size = New System.Drawing.Size(457, 69)
        Me.FolFrm.Text = "Folders"
        '
        'FolLyo
        '
        Me.FolLyo.AutoSize = True
        Me.FolLyo.ColumnCount = 3
        Me.FolLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FolLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FolLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FolLyo.Controls.Add(Me.LblWeb, 0, 1)
        Me.FolLyo.Controls.Add(Me.LblSym, 0, 0)
        Me.FolLyo.Controls.Add(Me.SymFol, 1, 0)
        Me.FolLyo.Controls.Add(Me.SymSel, 2, 0)
        Me.FolLyo.Controls.Add(Me.WebFol, 1, 1)
        Me.FolLyo.Controls.Add(Me.WebSel, 2, 1)
        Me.FolLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolLyo.Location = New System.Drawing.Point(3, 16)
        Me.FolLyo.Name = "FolLyo"
        Me.FolLyo.RowCount = 2
        Me.FolLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FolLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FolLyo.Size = New System.Drawing.Size(451, 50)
        '
        'LblWeb
        '
        Me.LblWeb.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblWeb.AutoSize = True
        Me.LblWeb.Location = New System.Drawing.Point(9, 31)
        Me.LblWeb.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.LblWeb.Name = "LblWeb"
        Me.LblWeb.Size = New System.Drawing.Size(41, 13)
        Me.LblWeb.Text = "Cache:"
        Me.LblWeb.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblSym
        '
        Me.LblSym.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblSym.AutoSize = True
        Me.LblSym.Location = New System.Drawing.Point(1, 6)
        Me.LblSym.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.LblSym.Name = "LblSym"
        Me.LblSym.Size = New System.Drawing.Size(49, 13)
        Me.LblSym.Text = "Symbols:"
        Me.LblSym.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SymFol
        '
        Me.SymFol.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SymFol.Location = New System.Drawing.Point(53, 2)
        Me.SymFol.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.SymFol.Name = "SymFol"
        Me.SymFol.Size = New System.Drawing.Size(368, 20)
        '
        'SymSel
        '
        Me.SymSel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SymSel.Location = New System.Drawing.Point(427, 2)
        Me.SymSel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.SymSel.Name = "SymSel"
        Me.SymSel.Size = New System.Drawing.Size(21, 21)
        Me.SymSel.Text = "..."
        '
        'WebFol
        '
        Me.WebFol.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebFol.Location = New System.Drawing.Point(53, 27)
        Me.WebFol.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.WebFol.Name = "WebFol"
        Me.WebFol.Size = New System.Drawing.Size(368, 20)
        '
        'WebSel
        '
        Me.WebSel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.WebSel.Location = New System.Drawing.Point(427, 27)
        Me.WebSel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.WebSel.Name = "WebSel"
        Me.WebSel.Size = New System.Drawing.Size(21, 21)
        Me.WebSel.Text = "..."
        '
        'AliFrm
        '
        Me.AliFrm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.AliFrm.AutoSize = True
        Me.AliFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AliFrm.Controls.Add(Me.AliLyo)
        Me.AliFrm.Location = New System.Drawing.Point(138, 3)
        Me.AliFrm.Name = "AliFrm"
        Me.AliFrm.Size = New System.Drawing.Size(263, 67)
        Me.AliFrm.Text = "Alignment"
        '
        'AliLyo
        '
        Me.AliLyo.AutoSize = True
        Me.AliLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AliLyo.ColumnCount = 4
        Me.AliLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.AliLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.AliLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.AliLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.AliLyo.Controls.Add(Me.Label1, 0, 1)
        Me.AliLyo.Controls.Add(Me.Label2, 0, 0)
        Me.AliLyo.Controls.Add(Me.StaTxt, 1, 0)
        Me.AliLyo.Controls.Add(Me.OfsTxt, 1, 1)
        Me.AliLyo.Controls.Add(Me.Label3, 2, 0)
        Me.AliLyo.Controls.Add(Me.FmtTxt, 3, 0)
        Me.AliLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AliLyo.Location = New System.Drawing.Point(3, 16)
        Me.AliLyo.Name = "AliLyo"
        Me.AliLyo.RowCount = 2
        Me.AliLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AliLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AliLyo.Size = New System.Drawing.Size(257, 48)
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 29)
        Me.Label1.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.Text = "Offset:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(1, 5)
        Me.Label2.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 13)
        Me.Label2.Text = "Station:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'StaTxt
        '
        Me.StaTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StaTxt.Location = New System.Drawing.Point(47, 2)
        Me.StaTxt.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.StaTxt.Name = "StaTxt"
        Me.StaTxt.Size = New System.Drawing.Size(79, 20)
        '
        'OfsTxt
        '
        Me.OfsTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OfsTxt.Location = New System.Drawing.Point(47, 26)
        Me.OfsTxt.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.OfsTxt.Name = "OfsTxt"
        Me.OfsTxt.Size = New System.Drawing.Size(79, 20)
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(130, 5)
        Me.Label3.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 13)
        Me.Label3.Text = "Format:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FmtTxt
        '
        Me.FmtTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FmtTxt.Location = New System.Drawing.Point(175, 2)
        Me.FmtTxt.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.FmtTxt.Name = "FmtTxt"
        Me.FmtTxt.Size = New System.Drawing.Size(79, 20)
        '
        'SurFrm
        '
        Me.SurFrm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SurFrm.AutoSize = True
        Me.SurFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SurFrm.Controls.Add(Me.SurLyo)
        Me.SurFrm.Location = New System.Drawing.Point(138, 153)
        Me.SurFrm.Name = "SurFrm"
        Me.SurFrm.Size = New System.Drawing.Size(263, 46)
        Me.SurFrm.Text = "Surface"
        '
        'SurLyo
        '
        Me.SurLyo.AutoSize = True
        Me.SurLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SurLyo.ColumnCount = 2
        Me.SurLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SurLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SurLyo.Controls.Add(Me.SurLb1, 0, 0)
        Me.SurLyo.Controls.Add(Me.TinMth, 1, 0)
        Me.SurLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SurLyo.Location = New System.Drawing.Point(3, 16)
        Me.SurLyo.Name = "SurLyo"
        Me.SurLyo.RowCount = 1
        Me.SurLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SurLyo.Size = New System.Drawing.Size(257, 27)
        '
        'SurLb1
        '
        Me.SurLb1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SurLb1.AutoSize = True
        Me.SurLb1.Location = New System.Drawing.Point(1, 7)
        Me.SurLb1.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.SurLb1.Name = "SurLb1"
        Me.SurLb1.Size = New System.Drawing.Size(116, 13)
        Me.SurLb1.Text = "Alternate Triangulation:"
        Me.SurLb1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TinMth
        '
        Me.TinMth.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TinMth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TinMth.FormattingEnabled = True
        Me.TinMth.Items.AddRange(New Object() {"Delaunay", "Dwyer"})
        Me.TinMth.Location = New System.Drawing.Point(120, 3)
        Me.TinMth.Name = "TinMth"
        Me.TinMth.Size = New System.Drawing.Size(134, 21)
        '
        'CivOptions
        '
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "CivOptions"
        Me.Size = New System.Drawing.Size(463, 301)
        Me.SetFrm.ResumeLayout(False)
        Me.SetFrm.PerformLayout()
        Me.SetLyo.ResumeLayout(False)
        Me.SetLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.OthFrm.ResumeLayout(False)
        Me.OthFrm.PerformLayout()
        Me.OthLyo.ResumeLayout(False)
        Me.OthLyo.PerformLayout()
        Me.FolFrm.ResumeLayout(False)
        Me.FolFrm.PerformLayout()
        Me.FolLyo.ResumeLayout(False)
        Me.FolLyo.PerformLayout()
        Me.AliFrm.ResumeLayout(False)
        Me.AliFrm.PerformLayout()
        Me.AliLyo.ResumeLayout(False)
        Me.AliLyo.PerformLayout()
        Me.SurFrm.ResumeLayout(False)
        Me.SurFrm.PerformLayout()
        Me.SurLyo.ResumeLayout(False)
        Me.SurLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SetFrm As System.Windows.Forms.GroupBox
    Friend WithEvents DynUpd As System.Windows.Forms.CheckBox
    Friend WithEvents UseNam As System.Windows.Forms.CheckBox
    Friend WithEvents UseAzi As System.Windows.Forms.CheckBox
    Friend WithEvents TooTip As System.Windows.Forms.ToolTip
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SetLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PlnLtp As System.Windows.Forms.CheckBox
    Friend WithEvents AliFrm As System.Windows.Forms.GroupBox
    Friend WithEvents AliLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents StaTxt As System.Windows.Forms.TextBox
    Friend WithEvents OfsTxt As System.Windows.Forms.TextBox
    Friend WithEvents FolFrm As System.Windows.Forms.GroupBox
    Friend WithEvents FolLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LblWeb As System.Windows.Forms.Label
    Friend WithEvents LblSym As System.Windows.Forms.Label
    Friend WithEvents SymFol As System.Windows.Forms.TextBox
    Friend WithEvents SymSel As System.Windows.Forms.Button
    Friend WithEvents WebFol As System.Windows.Forms.TextBox
    Friend WithEvents WebSel As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FmtTxt As System.Windows.Forms.TextBox
    Friend WithEvents OthFrm As System.Windows.Forms.GroupBox
    Friend WithEvents OthLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents DecTol As System.Windows.Forms.NumericUpDown
    Friend WithEvents MidLab As System.Windows.Forms.Label
    Friend WithEvents MidOrd As System.Windows.Forms.NumericUpDown
    Friend WithEvents DwgWrn As System.Windows.Forms.CheckBox
    Friend WithEvents SurFrm As System.Windows.Forms.GroupBox
    Friend WithEvents SurLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SurLb1 As System.Windows.Forms.Label
    Friend WithEvents TinMth As System.Windows.Forms.ComboBox
End Class
