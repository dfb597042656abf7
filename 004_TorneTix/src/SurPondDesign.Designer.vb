<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SurPondDesign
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
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.FeaMin = New System.Windows.Forms.TextBox()
        Me.MaxLbl = New System.Windows.Forms.Label()
        Me.FeaLbl = New System.Windows.Forms.Label()
        Me.FeaNam = New System.Windows.Forms.TextBox()
        Me.FeaPik = New System.Windows.Forms.Button()
        Me.MinLbl = New System.Windows.Forms.Label()
        Me.FeaMax = New System.Windows.Forms.TextBox()
        Me.NamLbl = New System.Windows.Forms.Label()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.PrxBrk = New System.Windows.Forms.CheckBox()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SurFrm = New System.Windows.Forms.GroupBox()
        Me.SurLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.VolLbl = New System.Windows.Forms.Label()
        Me.VolSty = New System.Windows.Forms.ComboBox()
        Me.SecLbl = New System.Windows.Forms.Label()
        Me.PriLbl = New System.Windows.Forms.Label()
        Me.PriSty = New System.Windows.Forms.ComboBox()
        Me.RetSur = New System.Windows.Forms.CheckBox()
        Me.SecSty = New System.Windows.Forms.ComboBox()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SlpLbl = New System.Windows.Forms.Label()
        Me.PndNam = New System.Windows.Forms.TextBox()
        Me.MaxDis = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.WedAng = New System.Windows.Forms.NumericUpDown()
        Me.TarLbl = New System.Windows.Forms.Label()
        Me.SidSlp = New System.Windows.Forms.NumericUpDown()
        Me.TarVol = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.WedDis = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.BegOfs = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MidOrd = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TolVal = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PlnWed = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.FeaSit = New System.Windows.Forms.TextBox()
        Me.FeaAre = New System.Windows.Forms.TextBox()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ItrLab = New System.Windows.Forms.Label()
        Me.MaxItr = New System.Windows.Forms.NumericUpDown()
        Me.FrmLyo.SuspendLayout()
        Me.SurFrm.SuspendLayout()
        Me.SurLyo.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Accept
        '
        Me.Accept.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Accept.Enabled = False
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(72, 26)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(81, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(72, 26)
        Me.Cancel.Text = "Cancel"
        '
        'FeaMin
        '
        Me.FeaMin.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FeaMin.Location = New System.Drawing.Point(83, 55)
        Me.FeaMin.Name = "FeaMin"
        Me.FeaMin.ReadOnly = True
        Me.FeaMin.Size = New System.Drawing.Size(41, 20)
        Me.FeaMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MaxLbl
        '
        Me.MaxLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MaxLbl.AutoSize = True
        Me.MaxLbl.Location = New System.Drawing.Point(3, 58)
        Me.MaxLbl.Name = "MaxLbl"
        Me.MaxLbl.Size = New System.Drawing.Size(74, 13)
        Me.MaxLbl.Text = "Elevation Min:"
        Me.MaxLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FeaLbl
        '
        Me.FeaLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.FeaLbl.AutoSize = True
        Me.FeaLbl.Location = New System.Drawing.Point(11, 6)
        Me.FeaLbl.Name = "FeaLbl"
        Me.FeaLbl.Size = New System.Drawing.Size(66, 13)
        Me.FeaLbl.Text = "FeatureLine:"
        Me.FeaLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FeaNam
        '
        Me.FeaNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrmLyo.SetColumnSpan(Me.FeaNam, 3)
        Me.FeaNam.Location = New System.Drawing.Point(83, 3)
        Me.FeaNam.Name = "FeaNam"
        Me.FeaNam.ReadOnly = True
        Me.FeaNam.Size = New System.Drawing.Size(164, 20)
        Me.FeaNam.Text = "(Pick FeatureLine First)"
        '
        'FeaPik
        '
        Me.FeaPik.Location = New System.Drawing.Point(253, 3)
        Me.FeaPik.Name = "FeaPik"
        Me.FeaPik.Size = New System.Drawing.Size(20, 20)
        Me.FeaPik.Text = "<"
        '
        'MinLbl
        '
        Me.MinLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MinLbl.AutoSize = True
        Me.MinLbl.Location = New System.Drawing.Point(146, 58)
        Me.MinLbl.Name = "MinLbl"
        Me.MinLbl.Size = New System.Drawing.Size(54, 13)
        Me.MinLbl.Text = "Maximum:"
        Me.MinLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FeaMax
        '
        Me.FeaMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FeaMax.Location = New System.Drawing.Point(206, 55)
        Me.FeaMax.Name = "FeaMax"
        Me.FeaMax.ReadOnly = True
        Me.FeaMax.Size = New System.Drawing.Size(41, 20)
        Me.FeaMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'NamLbl
        '
        Me.NamLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.NamLbl.AutoSize = True
        Me.NamLbl.Location = New System.Drawing.Point(11, 84)
        Me.NamLbl.Name = "NamLbl"
        Me.NamLbl.Size = New System.Drawing.Size(66, 13)
        Me.NamLbl.Text = "Pond Name:"
        Me.NamLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.Location = New System.Drawing.Point(159, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(72, 26)
        Me.ShoHlp.Text = "Help ..."
        '
        'PrxBrk
        '
        Me.PrxBrk.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PrxBrk.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.PrxBrk, 4)
        Me.PrxBrk.Location = New System.Drawing.Point(83, 237)
        Me.PrxBrk.Name = "PrxBrk"
        Me.PrxBrk.Size = New System.Drawing.Size(147, 18)
        Me.PrxBrk.Text = "Use Proximity Breaklines"
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.SurFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(290, 443)
        '
        'SurFrm
        '
        Me.SurFrm.AutoSize = True
        Me.SurFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SurFrm.Controls.Add(Me.SurLyo)
        Me.SurFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SurFrm.Location = New System.Drawing.Point(3, 310)
        Me.SurFrm.Name = "SurFrm"
        Me.SurFrm.Size = New System.Drawing.Size(284, 92)
        Me.SurFrm.Text = "Surfaces/Styles"
        '
        'SurLyo
        '
        Me.SurLyo.AutoSize = True
        Me.SurLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SurLyo.ColumnCount = 3
        Me.SurLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.SurLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SurLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.SurLyo.Controls.Add(Me.VolLbl, 0, 3)
        Me.SurLyo.Controls.Add(Me.VolSty, 1, 3)
        Me.SurLyo.Controls.Add(Me.SecLbl, 0, 2)
        Me.SurLyo.Controls.Add(Me.PriLbl, 0, 1)
        Me.SurLyo.Controls.Add(Me.PriSty, 1, 1)
        Me.SurLyo.Controls.Add(Me.RetSur, 1, 0)
        Me.SurLyo.Controls.Add(Me.SecSty, 1, 2)
        Me.SurLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SurLyo.Location = New System.Drawing.Point(3, 16)
        Me.SurLyo.Name = "SurLyo"
        Me.SurLyo.RowCount = 4
        Me.SurLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SurLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SurLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SurLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SurLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.SurLyo.Size = New System.Drawing.Size(278, 73)
        '
        'VolLbl
        '
        Me.VolLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.VolLbl.AutoSize = True
        Me.VolLbl.Location = New System.Drawing.Point(32, 85)
        Me.VolLbl.Name = "VolLbl"
        Me.VolLbl.Size = New System.Drawing.Size(45, 13)
        Me.VolLbl.Text = "Volume:"
        Me.VolLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VolSty
        '
        Me.VolSty.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VolSty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VolSty.FormattingEnabled = True
        Me.VolSty.Location = New System.Drawing.Point(83, 81)
        Me.VolSty.Name = "VolSty"
        Me.VolSty.Size = New System.Drawing.Size(166, 21)
        '
        'SecLbl
        '
        Me.SecLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SecLbl.AutoSize = True
        Me.SecLbl.Location = New System.Drawing.Point(16, 58)
        Me.SecLbl.Name = "SecLbl"
        Me.SecLbl.Size = New System.Drawing.Size(61, 13)
        Me.SecLbl.Text = "Secondary:"
        Me.SecLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PriLbl
        '
        Me.PriLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.PriLbl.AutoSize = True
        Me.PriLbl.Location = New System.Drawing.Point(33, 31)
        Me.PriLbl.Name = "PriLbl"
        Me.PriLbl.Size = New System.Drawing.Size(44, 13)
        Me.PriLbl.Text = "Primary:"
        Me.PriLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PriSty
        '
        Me.PriSty.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PriSty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PriSty.FormattingEnabled = True
        Me.PriSty.Location = New System.Drawing.Point(83, 27)
        Me.PriSty.Name = "PriSty"
        Me.PriSty.Size = New System.Drawing.Size(166, 21)
        Me.PriSty.Sorted = True
        '
        'RetSur
        '
        Me.RetSur.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RetSur.AutoSize = True
        Me.SurLyo.SetColumnSpan(Me.RetSur, 2)
        Me.RetSur.Location = New System.Drawing.Point(83, 3)
        Me.RetSur.Name = "RetSur"
        Me.RetSur.Size = New System.Drawing.Size(178, 18)
        Me.RetSur.Text = "Retain Surfaces on Completion"
        '
        'SecSty
        '
        Me.SecSty.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SecSty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SecSty.FormattingEnabled = True
        Me.SecSty.Location = New System.Drawing.Point(83, 54)
        Me.SecSty.Name = "SecSty"
        Me.SecSty.Size = New System.Drawing.Size(166, 21)
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = True
        Me.PrmFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Size = New System.Drawing.Size(284, 301)
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmLyo.ColumnCount = 5
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.PrmLyo.Controls.Add(Me.FeaMin, 1, 2)
        Me.PrmLyo.Controls.Add(Me.MaxLbl, 0, 2)
        Me.PrmLyo.Controls.Add(Me.FeaLbl, 0, 0)
        Me.PrmLyo.Controls.Add(Me.FeaNam, 1, 0)
        Me.PrmLyo.Controls.Add(Me.FeaPik, 4, 0)
        Me.PrmLyo.Controls.Add(Me.SlpLbl, 0, 4)
        Me.PrmLyo.Controls.Add(Me.PndNam, 1, 3)
        Me.PrmLyo.Controls.Add(Me.NamLbl, 0, 3)
        Me.PrmLyo.Controls.Add(Me.MaxDis, 1, 5)
        Me.PrmLyo.Controls.Add(Me.Label1, 0, 5)
        Me.PrmLyo.Controls.Add(Me.Label4, 0, 6)
        Me.PrmLyo.Controls.Add(Me.WedAng, 1, 6)
        Me.PrmLyo.Controls.Add(Me.TarLbl, 0, 7)
        Me.PrmLyo.Controls.Add(Me.SidSlp, 1, 4)
        Me.PrmLyo.Controls.Add(Me.MinLbl, 2, 2)
        Me.PrmLyo.Controls.Add(Me.FeaMax, 3, 2)
        Me.PrmLyo.Controls.Add(Me.TarVol, 1, 7)
        Me.PrmLyo.Controls.Add(Me.Label5, 2, 6)
        Me.PrmLyo.Controls.Add(Me.WedDis, 3, 6)
        Me.PrmLyo.Controls.Add(Me.Label6, 2, 4)
        Me.PrmLyo.Controls.Add(Me.BegOfs, 3, 4)
        Me.PrmLyo.Controls.Add(Me.Label3, 2, 5)
        Me.PrmLyo.Controls.Add(Me.MidOrd, 3, 5)
        Me.PrmLyo.Controls.Add(Me.Label8, 2, 7)
        Me.PrmLyo.Controls.Add(Me.TolVal, 3, 7)
        Me.PrmLyo.Controls.Add(Me.Label7, 4, 7)
        Me.PrmLyo.Controls.Add(Me.PrxBrk, 1, 9)
        Me.PrmLyo.Controls.Add(Me.PlnWed, 1, 10)
        Me.PrmLyo.Controls.Add(Me.Label2, 0, 1)
        Me.PrmLyo.Controls.Add(Me.Label9, 2, 1)
        Me.PrmLyo.Controls.Add(Me.FeaSit, 1, 1)
        Me.PrmLyo.Controls.Add(Me.FeaAre, 3, 1)
        Me.PrmLyo.Controls.Add(Me.ItrLab, 0, 8)
        Me.PrmLyo.Controls.Add(Me.MaxItr, 1, 8)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 11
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
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrmLyo.Size = New System.Drawing.Size(278, 282)
        '
        'SlpLbl
        '
        Me.SlpLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SlpLbl.AutoSize = True
        Me.SlpLbl.Location = New System.Drawing.Point(11, 110)
        Me.SlpLbl.Name = "SlpLbl"
        Me.SlpLbl.Size = New System.Drawing.Size(66, 13)
        Me.SlpLbl.Text = "Side Slopes:"
        Me.SlpLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PndNam
        '
        Me.PndNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrmLyo.SetColumnSpan(Me.PndNam, 3)
        Me.PndNam.Location = New System.Drawing.Point(83, 81)
        Me.PndNam.Name = "PndNam"
        Me.PndNam.Size = New System.Drawing.Size(164, 20)
        '
        'MaxDis
        '
        Me.MaxDis.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MaxDis.AutoSize = True
        Me.MaxDis.DecimalPlaces = 1
        Me.MaxDis.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.MaxDis.Location = New System.Drawing.Point(83, 133)
        Me.MaxDis.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.MaxDis.Name = "MaxDis"
        Me.MaxDis.Size = New System.Drawing.Size(41, 20)
        Me.MaxDis.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 136)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.Text = "Max Distance:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 162)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(69, 13)
        Me.Label4.Text = "Weed Angle:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'WedAng
        '
        Me.WedAng.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WedAng.AutoSize = True
        Me.WedAng.DecimalPlaces = 1
        Me.WedAng.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.WedAng.Location = New System.Drawing.Point(83, 159)
        Me.WedAng.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.WedAng.Name = "WedAng"
        Me.WedAng.Size = New System.Drawing.Size(41, 20)
        Me.WedAng.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TarLbl
        '
        Me.TarLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TarLbl.AutoSize = True
        Me.TarLbl.Location = New System.Drawing.Point(3, 188)
        Me.TarLbl.Name = "TarLbl"
        Me.TarLbl.Size = New System.Drawing.Size(74, 13)
        Me.TarLbl.Text = "Target Volume:"
        Me.TarLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SidSlp
        '
        Me.SidSlp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SidSlp.AutoSize = True
        Me.SidSlp.DecimalPlaces = 1
        Me.SidSlp.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.SidSlp.Location = New System.Drawing.Point(83, 107)
        Me.SidSlp.Maximum = New Decimal(New Integer() {100, 0, 0, 65536})
        Me.SidSlp.Minimum = New Decimal(New Integer() {10, 0, 0, 65536})
        Me.SidSlp.Name = "SidSlp"
        Me.SidSlp.Size = New System.Drawing.Size(41, 20)
        Me.SidSlp.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.SidSlp.Value = New Decimal(New Integer() {10, 0, 0, 65536})
        '
        'TarVol
        '
        Me.TarVol.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarVol.AutoSize = True
        Me.TarVol.DecimalPlaces = 1
        Me.TarVol.Increment = New Decimal(New Integer() {250, 0, 0, 65536})
        Me.TarVol.Location = New System.Drawing.Point(83, 185)
        Me.TarVol.Maximum = New Decimal(New Integer() {999999999, 0, 0, 0})
        Me.TarVol.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TarVol.Name = "TarVol"
        Me.TarVol.Size = New System.Drawing.Size(41, 20)
        Me.TarVol.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TarVol.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(148, 162)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(52, 13)
        Me.Label5.Text = "Distance:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'WedDis
        '
        Me.WedDis.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WedDis.AutoSize = True
        Me.WedDis.DecimalPlaces = 1
        Me.WedDis.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.WedDis.Location = New System.Drawing.Point(206, 159)
        Me.WedDis.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.WedDis.Name = "WedDis"
        Me.WedDis.Size = New System.Drawing.Size(41, 20)
        Me.WedDis.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(135, 110)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 13)
        Me.Label6.Text = "Initial Offset:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BegOfs
        '
        Me.BegOfs.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BegOfs.AutoSize = True
        Me.BegOfs.DecimalPlaces = 1
        Me.BegOfs.Increment = New Decimal(New Integer() {50, 0, 0, 65536})
        Me.BegOfs.Location = New System.Drawing.Point(206, 107)
        Me.BegOfs.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.BegOfs.Minimum = New Decimal(New Integer() {50, 0, 0, 65536})
        Me.BegOfs.Name = "BegOfs"
        Me.BegOfs.Size = New System.Drawing.Size(41, 20)
        Me.BegOfs.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.BegOfs.Value = New Decimal(New Integer() {50, 0, 0, 65536})
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(130, 136)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 13)
        Me.Label3.Text = "Mid Ordinate:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MidOrd
        '
        Me.MidOrd.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MidOrd.AutoSize = True
        Me.MidOrd.DecimalPlaces = 1
        Me.MidOrd.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.MidOrd.Location = New System.Drawing.Point(206, 133)
        Me.MidOrd.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.MidOrd.Name = "MidOrd"
        Me.MidOrd.Size = New System.Drawing.Size(41, 20)
        Me.MidOrd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(148, 188)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(52, 13)
        Me.Label8.Text = "Variance:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TolVal
        '
        Me.TolVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TolVal.AutoSize = True
        Me.TolVal.DecimalPlaces = 1
        Me.TolVal.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.TolVal.Location = New System.Drawing.Point(206, 185)
        Me.TolVal.Maximum = New Decimal(New Integer() {50, 0, 0, 65536})
        Me.TolVal.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.TolVal.Name = "TolVal"
        Me.TolVal.Size = New System.Drawing.Size(41, 20)
        Me.TolVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TolVal.Value = New Decimal(New Integer() {10, 0, 0, 65536})
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(253, 188)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(15, 13)
        Me.Label7.Text = "%"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PlnWed
        '
        Me.PlnWed.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PlnWed.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.PlnWed, 4)
        Me.PlnWed.Location = New System.Drawing.Point(83, 261)
        Me.PlnWed.Name = "PlnWed"
        Me.PlnWed.Size = New System.Drawing.Size(149, 18)
        Me.PlnWed.Text = "Weed Resulting Vertices"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 13)
        Me.Label2.Text = "Site Name:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(138, 32)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(62, 13)
        Me.Label9.Text = "Plane Area:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FeaSit
        '
        Me.FeaSit.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FeaSit.Location = New System.Drawing.Point(83, 29)
        Me.FeaSit.Name = "FeaSit"
        Me.FeaSit.ReadOnly = True
        Me.FeaSit.Size = New System.Drawing.Size(41, 20)
        '
        'FeaAre
        '
        Me.FeaAre.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FeaAre.Location = New System.Drawing.Point(206, 29)
        Me.FeaAre.Name = "FeaAre"
        Me.FeaAre.ReadOnly = True
        Me.FeaAre.Size = New System.Drawing.Size(41, 20)
        Me.FeaAre.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.BtnLyo.AutoSize = True
        Me.BtnLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(28, 408)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(234, 32)
        '
        'ItrLab
        '
        Me.ItrLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ItrLab.AutoSize = True
        Me.ItrLab.Location = New System.Drawing.Point(3, 214)
        Me.ItrLab.Name = "ItrLab"
        Me.ItrLab.Size = New System.Drawing.Size(74, 13)
        Me.ItrLab.Text = "Max Iterations:"
        Me.ItrLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MaxItr
        '
        Me.MaxItr.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MaxItr.AutoSize = True
        Me.MaxItr.Increment = New Decimal(New Integer() {1, 0, 0, 0})
        Me.MaxItr.Location = New System.Drawing.Point(83, 211)
        Me.MaxItr.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.MaxItr.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.MaxItr.Name = "MaxItr"
        Me.MaxItr.Size = New System.Drawing.Size(41, 20)
        Me.MaxItr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.MaxItr.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'SurPondDesign
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(296, 449)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SurPondDesign"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Pond Design"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.SurFrm.ResumeLayout(False)
        Me.SurFrm.PerformLayout()
        Me.SurLyo.ResumeLayout(False)
        Me.SurLyo.PerformLayout()
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents FeaLbl As System.Windows.Forms.Label
    Public WithEvents NamLbl As System.Windows.Forms.Label
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents PrxBrk As System.Windows.Forms.CheckBox
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FeaNam As System.Windows.Forms.TextBox
    Friend WithEvents FeaPik As System.Windows.Forms.Button
    Friend WithEvents FeaMin As System.Windows.Forms.TextBox
    Public WithEvents MaxLbl As System.Windows.Forms.Label
    Public WithEvents MinLbl As System.Windows.Forms.Label
    Friend WithEvents FeaMax As System.Windows.Forms.TextBox
    Public WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PndNam As System.Windows.Forms.TextBox
    Public WithEvents TarLbl As System.Windows.Forms.Label
    Public WithEvents SlpLbl As System.Windows.Forms.Label
    Friend WithEvents MaxDis As System.Windows.Forms.NumericUpDown
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents VolSty As System.Windows.Forms.ComboBox
    Friend WithEvents SecSty As System.Windows.Forms.ComboBox
    Friend WithEvents PriSty As System.Windows.Forms.ComboBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents MidOrd As System.Windows.Forms.NumericUpDown
    Friend WithEvents WedAng As System.Windows.Forms.NumericUpDown
    Friend WithEvents WedDis As System.Windows.Forms.NumericUpDown
    Friend WithEvents SidSlp As System.Windows.Forms.NumericUpDown
    Friend WithEvents TarVol As System.Windows.Forms.NumericUpDown
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TolVal As System.Windows.Forms.NumericUpDown
    Public WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents BegOfs As System.Windows.Forms.NumericUpDown
    Public WithEvents SurFrm As System.Windows.Forms.GroupBox
    Friend WithEvents SurLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents VolLbl As System.Windows.Forms.Label
    Public WithEvents SecLbl As System.Windows.Forms.Label
    Public WithEvents PriLbl As System.Windows.Forms.Label
    Public WithEvents RetSur As System.Windows.Forms.CheckBox
    Public WithEvents PlnWed As System.Windows.Forms.CheckBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents FeaSit As System.Windows.Forms.TextBox
    Friend WithEvents FeaAre As System.Windows.Forms.TextBox
    Public WithEvents ItrLab As System.Windows.Forms.Label
    Friend WithEvents MaxItr As System.Windows.Forms.NumericUpDown
End Class
