<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SurVolumeIncr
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
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SurVolumeIncr))
        Me.Cancel = New System.Windows.Forms.Button()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SurLbl = New System.Windows.Forms.Label()
        Me.PriNam = New System.Windows.Forms.ComboBox()
        Me.HorLbl = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PriLb1 = New System.Windows.Forms.Label()
        Me.PriBot = New System.Windows.Forms.TextBox()
        Me.PriLb2 = New System.Windows.Forms.Label()
        Me.PriTop = New System.Windows.Forms.TextBox()
        Me.DivLbl = New System.Windows.Forms.Label()
        Me.AddSng = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ClrLst = New System.Windows.Forms.Button()
        Me.AddInt = New System.Windows.Forms.Button()
        Me.BegElv = New System.Windows.Forms.NumericUpDown()
        Me.EndElv = New System.Windows.Forms.NumericUpDown()
        Me.IntVal = New System.Windows.Forms.NumericUpDown()
        Me.SngElv = New System.Windows.Forms.NumericUpDown()
        Me.SecNam = New System.Windows.Forms.ComboBox()
        Me.SecBot = New System.Windows.Forms.TextBox()
        Me.SecLb1 = New System.Windows.Forms.Label()
        Me.SecLb2 = New System.Windows.Forms.Label()
        Me.SecTop = New System.Windows.Forms.TextBox()
        Me.SecTog = New System.Windows.Forms.CheckBox()
        Me.ElvPan = New System.Windows.Forms.Panel()
        Me.ElvLst = New System.Windows.Forms.ListBox()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ResFrm = New System.Windows.Forms.GroupBox()
        Me.ResGrd = New System.Windows.Forms.DataGridView()
        Me.ColElv = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColRis = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColAre = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColCut = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColFil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ProBar = New System.Windows.Forms.ProgressBar()
        Me.TooBar = New System.Windows.Forms.ToolStrip()
        Me.PrcLst = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.BasUse = New System.Windows.Forms.ToolStripButton()
        Me.BasElv = New System.Windows.Forms.ToolStripTextBox()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
        Me.SepThr = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TooTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ImgLst = New System.Windows.Forms.ImageList(Me.components)
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.ElvPan.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.ResFrm.SuspendLayout()
        Me.TooBar.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(3, 0)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(66, 27)
        Me.Cancel.Text = "Exit"
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = True
        Me.PrmFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Padding = New System.Windows.Forms.Padding(3, 3, 3, 6)
        Me.PrmFrm.Size = New System.Drawing.Size(332, 250)
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmLyo.ColumnCount = 5
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.Controls.Add(Me.SurLbl, 0, 0)
        Me.PrmLyo.Controls.Add(Me.PriNam, 1, 0)
        Me.PrmLyo.Controls.Add(Me.HorLbl, 0, 4)
        Me.PrmLyo.Controls.Add(Me.Label1, 3, 4)
        Me.PrmLyo.Controls.Add(Me.Label2, 3, 5)
        Me.PrmLyo.Controls.Add(Me.Label3, 3, 6)
        Me.PrmLyo.Controls.Add(Me.PriLb1, 0, 1)
        Me.PrmLyo.Controls.Add(Me.PriBot, 1, 1)
        Me.PrmLyo.Controls.Add(Me.PriLb2, 3, 1)
        Me.PrmLyo.Controls.Add(Me.PriTop, 4, 1)
        Me.PrmLyo.Controls.Add(Me.DivLbl, 2, 7)
        Me.PrmLyo.Controls.Add(Me.AddSng, 2, 8)
        Me.PrmLyo.Controls.Add(Me.Label5, 3, 8)
        Me.PrmLyo.Controls.Add(Me.ClrLst, 1, 9)
        Me.PrmLyo.Controls.Add(Me.AddInt, 2, 4)
        Me.PrmLyo.Controls.Add(Me.BegElv, 4, 4)
        Me.PrmLyo.Controls.Add(Me.EndElv, 4, 5)
        Me.PrmLyo.Controls.Add(Me.IntVal, 4, 6)
        Me.PrmLyo.Controls.Add(Me.SngElv, 4, 8)
        Me.PrmLyo.Controls.Add(Me.SecNam, 1, 2)
        Me.PrmLyo.Controls.Add(Me.SecBot, 1, 3)
        Me.PrmLyo.Controls.Add(Me.SecLb1, 0, 3)
        Me.PrmLyo.Controls.Add(Me.SecLb2, 3, 3)
        Me.PrmLyo.Controls.Add(Me.SecTop, 4, 3)
        Me.PrmLyo.Controls.Add(Me.SecTog, 0, 2)
        Me.PrmLyo.Controls.Add(Me.ElvPan, 1, 4)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 10
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.Size = New System.Drawing.Size(326, 228)
        '
        'SurLbl
        '
        Me.SurLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SurLbl.AutoSize = True
        Me.SurLbl.Location = New System.Drawing.Point(39, 6)
        Me.SurLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.SurLbl.Name = "SurLbl"
        Me.SurLbl.Size = New System.Drawing.Size(44, 13)
        Me.SurLbl.Text = "Primary:"
        Me.SurLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PriNam
        '
        Me.PriNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PriNam.BackColor = System.Drawing.SystemColors.Window
        Me.PrmLyo.SetColumnSpan(Me.PriNam, 4)
        Me.PriNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PriNam.Location = New System.Drawing.Point(86, 2)
        Me.PriNam.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PriNam.Name = "PriNam"
        Me.PriNam.Size = New System.Drawing.Size(237, 21)
        '
        'HorLbl
        '
        Me.HorLbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HorLbl.AutoSize = True
        Me.HorLbl.Location = New System.Drawing.Point(24, 103)
        Me.HorLbl.Margin = New System.Windows.Forms.Padding(3, 5, 0, 0)
        Me.HorLbl.Name = "HorLbl"
        Me.HorLbl.Size = New System.Drawing.Size(59, 13)
        Me.HorLbl.Text = "Elevations:"
        Me.HorLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(187, 105)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.Text = "Beg Elev:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(187, 130)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.Text = "End Elev:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(195, 154)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 13)
        Me.Label3.Text = "Interval:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PriLb1
        '
        Me.PriLb1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.PriLb1.AutoSize = True
        Me.PriLb1.Location = New System.Drawing.Point(33, 30)
        Me.PriLb1.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PriLb1.Name = "PriLb1"
        Me.PriLb1.Size = New System.Drawing.Size(50, 13)
        Me.PriLb1.Text = "Bot Elev:"
        Me.PriLb1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PriBot
        '
        Me.PriBot.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PriBot.Location = New System.Drawing.Point(86, 27)
        Me.PriBot.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PriBot.Name = "PriBot"
        Me.PriBot.ReadOnly = True
        Me.PriBot.Size = New System.Drawing.Size(65, 20)
        '
        'PriLb2
        '
        Me.PriLb2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.PriLb2.AutoSize = True
        Me.PriLb2.Location = New System.Drawing.Point(187, 30)
        Me.PriLb2.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PriLb2.Name = "PriLb2"
        Me.PriLb2.Size = New System.Drawing.Size(53, 13)
        Me.PriLb2.Text = "Top Elev:"
        Me.PriLb2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PriTop
        '
        Me.PriTop.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PriTop.Location = New System.Drawing.Point(243, 27)
        Me.PriTop.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PriTop.Name = "PriTop"
        Me.PriTop.ReadOnly = True
        Me.PriTop.Size = New System.Drawing.Size(80, 20)
        '
        'DivLbl
        '
        Me.DivLbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DivLbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrmLyo.SetColumnSpan(Me.DivLbl, 3)
        Me.DivLbl.Location = New System.Drawing.Point(157, 173)
        Me.DivLbl.Name = "DivLbl"
        Me.DivLbl.Size = New System.Drawing.Size(166, 5)
        '
        'AddSng
        '
        Me.AddSng.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.AddSng.AutoSize = True
        Me.AddSng.Location = New System.Drawing.Point(157, 180)
        Me.AddSng.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.AddSng.Name = "AddSng"
        Me.AddSng.Size = New System.Drawing.Size(23, 23)
        Me.AddSng.Text = "+"
        Me.TooTip.SetToolTip(Me.AddSng, "Add Specified Elevation")
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(186, 185)
        Me.Label5.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(54, 13)
        Me.Label5.Text = "Elevation:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ClrLst
        '
        Me.ClrLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClrLst.AutoSize = True
        Me.ClrLst.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClrLst.Location = New System.Drawing.Point(83, 205)
        Me.ClrLst.Margin = New System.Windows.Forms.Padding(0)
        Me.ClrLst.Name = "ClrLst"
        Me.ClrLst.Size = New System.Drawing.Size(71, 23)
        Me.ClrLst.Text = "Clear List"
        '
        'AddInt
        '
        Me.AddInt.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.AddInt.AutoSize = True
        Me.AddInt.Location = New System.Drawing.Point(157, 100)
        Me.AddInt.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.AddInt.Name = "AddInt"
        Me.AddInt.Size = New System.Drawing.Size(23, 23)
        Me.AddInt.Text = "+"
        Me.TooTip.SetToolTip(Me.AddInt, "Add Specified Range")
        '
        'BegElv
        '
        Me.BegElv.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BegElv.AutoSize = True
        Me.BegElv.DecimalPlaces = 1
        Me.BegElv.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.BegElv.Location = New System.Drawing.Point(243, 101)
        Me.BegElv.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BegElv.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.BegElv.Minimum = New Decimal(New Integer() {32000, 0, 0, -2147483648})
        Me.BegElv.Name = "BegElv"
        Me.BegElv.Size = New System.Drawing.Size(80, 20)
        Me.BegElv.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EndElv
        '
        Me.EndElv.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EndElv.AutoSize = True
        Me.EndElv.DecimalPlaces = 1
        Me.EndElv.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.EndElv.Location = New System.Drawing.Point(243, 127)
        Me.EndElv.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.EndElv.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.EndElv.Minimum = New Decimal(New Integer() {32000, 0, 0, -2147483648})
        Me.EndElv.Name = "EndElv"
        Me.EndElv.Size = New System.Drawing.Size(80, 20)
        Me.EndElv.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'IntVal
        '
        Me.IntVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.IntVal.AutoSize = True
        Me.IntVal.DecimalPlaces = 1
        Me.IntVal.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.IntVal.Location = New System.Drawing.Point(243, 151)
        Me.IntVal.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.IntVal.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.IntVal.Minimum = New Decimal(New Integer() {32000, 0, 0, -2147483648})
        Me.IntVal.Name = "IntVal"
        Me.IntVal.Size = New System.Drawing.Size(80, 20)
        Me.IntVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SngElv
        '
        Me.SngElv.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SngElv.AutoSize = True
        Me.SngElv.DecimalPlaces = 1
        Me.SngElv.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.SngElv.Location = New System.Drawing.Point(243, 181)
        Me.SngElv.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.SngElv.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.SngElv.Minimum = New Decimal(New Integer() {32000, 0, 0, -2147483648})
        Me.SngElv.Name = "SngElv"
        Me.SngElv.Size = New System.Drawing.Size(80, 20)
        Me.SngElv.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SecNam
        '
        Me.SecNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SecNam.BackColor = System.Drawing.SystemColors.Window
        Me.PrmLyo.SetColumnSpan(Me.SecNam, 4)
        Me.SecNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SecNam.Location = New System.Drawing.Point(86, 51)
        Me.SecNam.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.SecNam.Name = "SecNam"
        Me.SecNam.Size = New System.Drawing.Size(237, 21)
        '
        'SecBot
        '
        Me.SecBot.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SecBot.Location = New System.Drawing.Point(86, 76)
        Me.SecBot.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.SecBot.Name = "SecBot"
        Me.SecBot.ReadOnly = True
        Me.SecBot.Size = New System.Drawing.Size(65, 20)
        '
        'SecLb1
        '
        Me.SecLb1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SecLb1.AutoSize = True
        Me.SecLb1.Location = New System.Drawing.Point(33, 79)
        Me.SecLb1.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.SecLb1.Name = "SecLb1"
        Me.SecLb1.Size = New System.Drawing.Size(50, 13)
        Me.SecLb1.Text = "Bot Elev:"
        Me.SecLb1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SecLb2
        '
        Me.SecLb2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SecLb2.AutoSize = True
        Me.SecLb2.Location = New System.Drawing.Point(187, 79)
        Me.SecLb2.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.SecLb2.Name = "SecLb2"
        Me.SecLb2.Size = New System.Drawing.Size(53, 13)
        Me.SecLb2.Text = "Top Elev:"
        Me.SecLb2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SecTop
        '
        Me.SecTop.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SecTop.Location = New System.Drawing.Point(243, 76)
        Me.SecTop.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.SecTop.Name = "SecTop"
        Me.SecTop.ReadOnly = True
        Me.SecTop.Size = New System.Drawing.Size(80, 20)
        '
        'SecTog
        '
        Me.SecTog.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SecTog.AutoSize = True
        Me.SecTog.Enabled = False
        Me.SecTog.Location = New System.Drawing.Point(3, 53)
        Me.SecTog.Name = "SecTog"
        Me.SecTog.Size = New System.Drawing.Size(77, 17)
        Me.SecTog.Text = "Secondary"
        '
        'ElvPan
        '
        Me.ElvPan.BackColor = System.Drawing.SystemColors.Window
        Me.ElvPan.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ElvPan.Controls.Add(Me.ElvLst)
        Me.ElvPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ElvPan.Location = New System.Drawing.Point(86, 101)
        Me.ElvPan.Name = "ElvPan"
        Me.ElvPan.Padding = New System.Windows.Forms.Padding(1)
        Me.PrmLyo.SetRowSpan(Me.ElvPan, 5)
        Me.ElvPan.Size = New System.Drawing.Size(65, 101)
        '
        'ElvLst
        '
        Me.ElvLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ElvLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ElvLst.FormattingEnabled = True
        Me.ElvLst.Location = New System.Drawing.Point(1, 1)
        Me.ElvLst.Name = "ElvLst"
        Me.ElvLst.Size = New System.Drawing.Size(61, 97)
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.Location = New System.Drawing.Point(75, 0)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(66, 27)
        Me.ShoHlp.Text = "Help ..."
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.ResFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(338, 465)
        '
        'ResFrm
        '
        Me.ResFrm.Controls.Add(Me.ResGrd)
        Me.ResFrm.Controls.Add(Me.ProBar)
        Me.ResFrm.Controls.Add(Me.TooBar)
        Me.ResFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResFrm.Location = New System.Drawing.Point(3, 259)
        Me.ResFrm.Name = "ResFrm"
        Me.ResFrm.Padding = New System.Windows.Forms.Padding(9, 6, 9, 9)
        Me.ResFrm.Size = New System.Drawing.Size(332, 170)
        Me.ResFrm.Text = "Results"
        '
        'ResGrd
        '
        Me.ResGrd.AllowUserToAddRows = False
        Me.ResGrd.AllowUserToDeleteRows = False
        Me.ResGrd.AllowUserToResizeRows = False
        Me.ResGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ResGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.ResGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ResGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColElv, Me.ColRis, Me.ColAre, Me.ColCut, Me.ColFil})
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ResGrd.DefaultCellStyle = DataGridViewCellStyle8
        Me.ResGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ResGrd.Location = New System.Drawing.Point(9, 45)
        Me.ResGrd.Name = "ResGrd"
        Me.ResGrd.RowHeadersVisible = False
        Me.ResGrd.RowTemplate.Height = 18
        Me.ResGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ResGrd.Size = New System.Drawing.Size(314, 108)
        '
        'ColElv
        '
        Me.ColElv.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Format = "0.00"
        Me.ColElv.DefaultCellStyle = DataGridViewCellStyle9
        Me.ColElv.HeaderText = "Elevation"
        Me.ColElv.Name = "ColElv"
        Me.ColElv.ReadOnly = True
        Me.ColElv.Width = 76
        '
        'ColRis
        '
        Me.ColRis.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle1.Format = "0.00"
        Me.ColRis.DefaultCellStyle = DataGridViewCellStyle1
        Me.ColRis.HeaderText = "Rise"
        Me.ColRis.Name = "ColRis"
        Me.ColRis.ReadOnly = True
        Me.ColRis.Width = 53
        '
        'ColAre
        '
        Me.ColAre.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "0.00"
        Me.ColAre.DefaultCellStyle = DataGridViewCellStyle2
        Me.ColAre.HeaderText = "Area"
        Me.ColAre.Name = "ColAre"
        Me.ColAre.ReadOnly = True
        Me.ColAre.Width = 54
        '
        'ColCut
        '
        Me.ColCut.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "0.00"
        Me.ColCut.DefaultCellStyle = DataGridViewCellStyle3
        Me.ColCut.HeaderText = "Cut"
        Me.ColCut.Name = "ColCut"
        Me.ColCut.ReadOnly = True
        Me.ColCut.Width = 48
        '
        'ColFil
        '
        Me.ColFil.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "0.00"
        Me.ColFil.DefaultCellStyle = DataGridViewCellStyle4
        Me.ColFil.HeaderText = "Fill"
        Me.ColFil.Name = "ColFil"
        Me.ColFil.ReadOnly = True
        Me.ColFil.Width = 44
        '
        'ProBar
        '
        Me.ProBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ProBar.Location = New System.Drawing.Point(9, 153)
        Me.ProBar.Name = "ProBar"
        Me.ProBar.Size = New System.Drawing.Size(314, 8)
        '
        'TooBar
        '
        Me.TooBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrcLst, Me.SepOne, Me.BasUse, Me.BasElv, Me.SepTwo, Me.TbrCpy, Me.TbrSav, Me.TbrPrt, Me.SepThr, Me.TbrTbl, Me.TbrExl, Me.TbrWrd})
        Me.TooBar.Location = New System.Drawing.Point(9, 19)
        Me.TooBar.Name = "TooBar"
        Me.TooBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.TooBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TooBar.Size = New System.Drawing.Size(314, 26)
        '
        'PrcLst
        '
        Me.PrcLst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrcLst.Image = Global.TorneTix.My.Resources.Resources.COG_DK
        Me.PrcLst.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.PrcLst.Name = "PrcLst"
        Me.PrcLst.Size = New System.Drawing.Size(23, 20)
        Me.PrcLst.Tag = "COG"
        Me.PrcLst.Text = "Process"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 23)
        '
        'BasUse
        '
        Me.BasUse.CheckOnClick = True
        Me.BasUse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BasUse.Image = Global.TorneTix.My.Resources.Resources.DOWNLOAD_DK
        Me.BasUse.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.BasUse.Name = "BasUse"
        Me.BasUse.Size = New System.Drawing.Size(23, 20)
        Me.BasUse.Tag = "DOWNLOAD"
        Me.BasUse.Text = "Use First Elevation as Base"
        '
        'BasElv
        '
        Me.BasElv.Name = "BasElv"
        Me.BasElv.ReadOnly = True
        Me.BasElv.Size = New System.Drawing.Size(69, 23)
        Me.BasElv.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.BasElv.ToolTipText = "Base Elevation Volume"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 23)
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
        'SepThr
        '
        Me.SepThr.Name = "SepThr"
        Me.SepThr.Size = New System.Drawing.Size(6, 23)
        '
        'TbrTbl
        '
        Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrTbl.Image = Global.TorneTix.My.Resources.Resources.CAD_DK
        Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrTbl.Name = "TbrTbl"
        Me.TbrTbl.Size = New System.Drawing.Size(23, 20)
        Me.TbrTbl.Tag = "CAD"
        Me.TbrTbl.Text = "Send to AutoCAD"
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
        'BtnLyo
        '
        Me.BtnLyo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.BtnLyo.AutoSize = True
        Me.BtnLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnLyo.ColumnCount = 2
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 1, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 0, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(97, 435)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(144, 27)
        '
        'ImgLst
        '
        Me.ImgLst.ImageStream = CType(resources.GetObject("ImgLst.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgLst.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgLst.Images.SetKeyName(0, "down")
        Me.ImgLst.Images.SetKeyName(1, "up")
        '
        'SurVolumeIncr
        '
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(344, 471)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(360, 510)
        Me.Name = "SurVolumeIncr"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Incremental Volumes"
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.ElvPan.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResFrm.ResumeLayout(False)
        Me.ResFrm.PerformLayout()
        Me.TooBar.ResumeLayout(False)
        Me.TooBar.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Public WithEvents PriNam As System.Windows.Forms.ComboBox
    Public WithEvents SurLbl As System.Windows.Forms.Label
    Public WithEvents HorLbl As System.Windows.Forms.Label
    Public WithEvents PriLb2 As System.Windows.Forms.Label
    Public WithEvents PriLb1 As System.Windows.Forms.Label
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents PrmLyo As TableLayoutPanel
    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents BtnLyo As TableLayoutPanel
    Public WithEvents ResFrm As GroupBox
    Friend WithEvents ResGrd As DataGridView
    Friend WithEvents TooBar As ToolStrip
    Friend WithEvents TbrCpy As ToolStripButton
    Friend WithEvents TbrSav As ToolStripButton
    Friend WithEvents TbrPrt As ToolStripButton
    Friend WithEvents SepThr As ToolStripSeparator
    Friend WithEvents TbrTbl As ToolStripButton
    Friend WithEvents TbrExl As ToolStripButton
    Friend WithEvents TbrWrd As ToolStripButton
    Friend WithEvents ElvLst As ListBox
    Friend WithEvents PriTop As TextBox
    Friend WithEvents PriBot As TextBox
    Friend WithEvents PrcLst As ToolStripButton
    Friend WithEvents SepOne As ToolStripSeparator
    Friend WithEvents AddInt As Button
    Public WithEvents Label1 As Label
    Public WithEvents Label2 As Label
    Public WithEvents Label3 As Label
    Friend WithEvents ProBar As ProgressBar
    Friend WithEvents DivLbl As Label
    Friend WithEvents AddSng As Button
    Public WithEvents Label5 As Label
    Friend WithEvents ClrLst As Button
    Friend WithEvents TooTip As ToolTip
    Friend WithEvents BegElv As NumericUpDown
    Friend WithEvents EndElv As NumericUpDown
    Friend WithEvents IntVal As NumericUpDown
    Friend WithEvents SngElv As NumericUpDown
    Friend WithEvents BasUse As ToolStripButton
    Friend WithEvents SepTwo As ToolStripSeparator
    Friend WithEvents BasElv As ToolStripTextBox
    Friend WithEvents ImgLst As ImageList
    Public WithEvents SecNam As ComboBox
    Friend WithEvents SecBot As TextBox
    Public WithEvents SecLb1 As Label
    Public WithEvents SecLb2 As Label
    Friend WithEvents SecTop As TextBox
    Friend WithEvents SecTog As CheckBox
    Friend WithEvents ElvPan As Panel
    Friend WithEvents ColElv As DataGridViewTextBoxColumn
    Friend WithEvents ColRis As DataGridViewTextBoxColumn
    Friend WithEvents ColAre As DataGridViewTextBoxColumn
    Friend WithEvents ColCut As DataGridViewTextBoxColumn
    Friend WithEvents ColFil As DataGridViewTextBoxColumn
End Class
