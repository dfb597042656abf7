<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SurExtractObjs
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
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SplCon = New System.Windows.Forms.SplitContainer()
        Me.SurFrm = New System.Windows.Forms.GroupBox()
        Me.SurLst = New System.Windows.Forms.ListBox()
        Me.SurStr = New System.Windows.Forms.StatusStrip()
        Me.SurSta = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SurBar = New System.Windows.Forms.ToolStrip()
        Me.SurAll = New System.Windows.Forms.ToolStripButton()
        Me.SurNon = New System.Windows.Forms.ToolStripButton()
        Me.OptFrm = New System.Windows.Forms.GroupBox()
        Me.OptLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.MinEmp = New System.Windows.Forms.CheckBox()
        Me.MajEmp = New System.Windows.Forms.CheckBox()
        Me.MinLab = New System.Windows.Forms.Label()
        Me.MinLay = New System.Windows.Forms.TextBox()
        Me.MajLay = New System.Windows.Forms.TextBox()
        Me.MajTog = New System.Windows.Forms.CheckBox()
        Me.MinTog = New System.Windows.Forms.CheckBox()
        Me.PntEmp = New System.Windows.Forms.CheckBox()
        Me.FacEmp = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.BdrEmp = New System.Windows.Forms.CheckBox()
        Me.FacLay = New System.Windows.Forms.TextBox()
        Me.BdrLay = New System.Windows.Forms.TextBox()
        Me.FacTog = New System.Windows.Forms.CheckBox()
        Me.FacLab = New System.Windows.Forms.Label()
        Me.PntLay = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PntTog = New System.Windows.Forms.CheckBox()
        Me.MajLab = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BdrTog = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.BdrLab = New System.Windows.Forms.Label()
        Me.PntLab = New System.Windows.Forms.Label()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FrmLyo.SuspendLayout()
        Me.SplCon.Panel1.SuspendLayout()
        Me.SplCon.Panel2.SuspendLayout()
        Me.SplCon.SuspendLayout()
        Me.SurFrm.SuspendLayout()
        Me.SurStr.SuspendLayout()
        Me.SurBar.SuspendLayout()
        Me.OptFrm.SuspendLayout()
        Me.OptLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.Controls.Add(Me.SplCon, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(482, 235)
        '
        'SplCon
        '
        Me.SplCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplCon.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplCon.Location = New System.Drawing.Point(3, 3)
        Me.SplCon.Name = "SplCon"
        '
        'SplCon.Panel1
        '
        Me.SplCon.Panel1.Controls.Add(Me.SurFrm)
        Me.SplCon.Panel1MinSize = 100
        '
        'SplCon.Panel2
        '
        Me.SplCon.Panel2.Controls.Add(Me.OptFrm)
        Me.SplCon.Size = New System.Drawing.Size(476, 190)
        Me.SplCon.SplitterDistance = 150
        Me.SplCon.SplitterWidth = 6
        '
        'SurFrm
        '
        Me.SurFrm.Controls.Add(Me.SurLst)
        Me.SurFrm.Controls.Add(Me.SurStr)
        Me.SurFrm.Controls.Add(Me.SurBar)
        Me.SurFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SurFrm.Location = New System.Drawing.Point(0, 0)
        Me.SurFrm.Name = "SurFrm"
        Me.SurFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.SurFrm.Size = New System.Drawing.Size(150, 190)
        Me.SurFrm.Text = "Surfaces"
        '
        'SurLst
        '
        Me.SurLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SurLst.FormattingEnabled = True
        Me.SurLst.Location = New System.Drawing.Point(6, 41)
        Me.SurLst.Name = "SurLst"
        Me.SurLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.SurLst.Size = New System.Drawing.Size(138, 121)
        Me.SurLst.Sorted = True
        '
        'SurStr
        '
        Me.SurStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SurSta})
        Me.SurStr.Location = New System.Drawing.Point(6, 162)
        Me.SurStr.Name = "SurStr"
        Me.SurStr.Size = New System.Drawing.Size(138, 22)
        Me.SurStr.SizingGrip = False
        '
        'SurSta
        '
        Me.SurSta.Name = "SurSta"
        Me.SurSta.Size = New System.Drawing.Size(123, 17)
        Me.SurSta.Spring = True
        Me.SurSta.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SurBar
        '
        Me.SurBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.SurBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SurAll, Me.SurNon})
        Me.SurBar.Location = New System.Drawing.Point(6, 16)
        Me.SurBar.Name = "SurBar"
        Me.SurBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.SurBar.Size = New System.Drawing.Size(138, 25)
        '
        'SurAll
        '
        Me.SurAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SurAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.SurAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SurAll.Name = "SurAll"
        Me.SurAll.Size = New System.Drawing.Size(23, 22)
        Me.SurAll.Tag = "CHECK1"
        Me.SurAll.Text = "Select All"
        '
        'SurNon
        '
        Me.SurNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SurNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.SurNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SurNon.Name = "SurNon"
        Me.SurNon.Size = New System.Drawing.Size(23, 22)
        Me.SurNon.Tag = "CHECK0"
        Me.SurNon.Text = "Clear All"
        '
        'OptFrm
        '
        Me.OptFrm.Controls.Add(Me.OptLyo)
        Me.OptFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptFrm.Location = New System.Drawing.Point(0, 0)
        Me.OptFrm.Name = "OptFrm"
        Me.OptFrm.Padding = New System.Windows.Forms.Padding(6, 6, 6, 3)
        Me.OptFrm.Size = New System.Drawing.Size(320, 190)
        Me.OptFrm.Text = "Options"
        '
        'OptLyo
        '
        Me.OptLyo.AutoSize = True
        Me.OptLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OptLyo.ColumnCount = 4
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OptLyo.Controls.Add(Me.MinEmp, 3, 3)
        Me.OptLyo.Controls.Add(Me.MajEmp, 3, 2)
        Me.OptLyo.Controls.Add(Me.MinLab, 0, 3)
        Me.OptLyo.Controls.Add(Me.MinLay, 2, 3)
        Me.OptLyo.Controls.Add(Me.MajLay, 2, 2)
        Me.OptLyo.Controls.Add(Me.MajTog, 1, 2)
        Me.OptLyo.Controls.Add(Me.MinTog, 1, 3)
        Me.OptLyo.Controls.Add(Me.PntEmp, 3, 5)
        Me.OptLyo.Controls.Add(Me.FacEmp, 3, 4)
        Me.OptLyo.Controls.Add(Me.Label5, 0, 0)
        Me.OptLyo.Controls.Add(Me.BdrEmp, 3, 1)
        Me.OptLyo.Controls.Add(Me.FacLay, 2, 4)
        Me.OptLyo.Controls.Add(Me.BdrLay, 2, 1)
        Me.OptLyo.Controls.Add(Me.FacTog, 1, 4)
        Me.OptLyo.Controls.Add(Me.FacLab, 0, 4)
        Me.OptLyo.Controls.Add(Me.PntLay, 2, 5)
        Me.OptLyo.Controls.Add(Me.Label1, 1, 0)
        Me.OptLyo.Controls.Add(Me.PntTog, 1, 5)
        Me.OptLyo.Controls.Add(Me.MajLab, 0, 2)
        Me.OptLyo.Controls.Add(Me.Label2, 2, 0)
        Me.OptLyo.Controls.Add(Me.BdrTog, 1, 1)
        Me.OptLyo.Controls.Add(Me.Label4, 3, 0)
        Me.OptLyo.Controls.Add(Me.BdrLab, 0, 1)
        Me.OptLyo.Controls.Add(Me.PntLab, 0, 5)
        Me.OptLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptLyo.Location = New System.Drawing.Point(6, 19)
        Me.OptLyo.Name = "OptLyo"
        Me.OptLyo.RowCount = 7
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OptLyo.Size = New System.Drawing.Size(308, 168)
        '
        'MinEmp
        '
        Me.MinEmp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MinEmp.AutoSize = True
        Me.MinEmp.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.MinEmp.Location = New System.Drawing.Point(278, 73)
        Me.MinEmp.Name = "MinEmp"
        Me.MinEmp.Size = New System.Drawing.Size(15, 14)
        Me.MinEmp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MajEmp
        '
        Me.MajEmp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MajEmp.AutoSize = True
        Me.MajEmp.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.MajEmp.Location = New System.Drawing.Point(278, 47)
        Me.MajEmp.Name = "MajEmp"
        Me.MajEmp.Size = New System.Drawing.Size(15, 14)
        Me.MajEmp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MinLab
        '
        Me.MinLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MinLab.AutoSize = True
        Me.MinLab.Location = New System.Drawing.Point(3, 73)
        Me.MinLab.Name = "MinLab"
        Me.MinLab.Size = New System.Drawing.Size(84, 13)
        Me.MinLab.Text = "Contours (Minor)"
        Me.MinLab.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MinLay
        '
        Me.MinLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MinLay.Location = New System.Drawing.Point(141, 70)
        Me.MinLay.Name = "MinLay"
        Me.MinLay.Size = New System.Drawing.Size(120, 20)
        '
        'MajLay
        '
        Me.MajLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MajLay.Location = New System.Drawing.Point(141, 44)
        Me.MajLay.Name = "MajLay"
        Me.MajLay.Size = New System.Drawing.Size(120, 20)
        '
        'MajTog
        '
        Me.MajTog.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MajTog.AutoSize = True
        Me.MajTog.Location = New System.Drawing.Point(106, 47)
        Me.MajTog.Name = "MajTog"
        Me.MajTog.Size = New System.Drawing.Size(15, 14)
        Me.MajTog.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MinTog
        '
        Me.MinTog.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MinTog.AutoSize = True
        Me.MinTog.Location = New System.Drawing.Point(106, 73)
        Me.MinTog.Name = "MinTog"
        Me.MinTog.Size = New System.Drawing.Size(15, 14)
        Me.MinTog.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PntEmp
        '
        Me.PntEmp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PntEmp.AutoSize = True
        Me.PntEmp.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.PntEmp.Location = New System.Drawing.Point(278, 125)
        Me.PntEmp.Name = "PntEmp"
        Me.PntEmp.Size = New System.Drawing.Size(15, 14)
        Me.PntEmp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FacEmp
        '
        Me.FacEmp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.FacEmp.AutoSize = True
        Me.FacEmp.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.FacEmp.Location = New System.Drawing.Point(278, 99)
        Me.FacEmp.Name = "FacEmp"
        Me.FacEmp.Size = New System.Drawing.Size(15, 14)
        Me.FacEmp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(3, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(84, 15)
        Me.Label5.Text = "Object"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BdrEmp
        '
        Me.BdrEmp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BdrEmp.AutoSize = True
        Me.BdrEmp.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.BdrEmp.Location = New System.Drawing.Point(278, 21)
        Me.BdrEmp.Name = "BdrEmp"
        Me.BdrEmp.Size = New System.Drawing.Size(15, 14)
        Me.BdrEmp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FacLay
        '
        Me.FacLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FacLay.Location = New System.Drawing.Point(141, 96)
        Me.FacLay.Name = "FacLay"
        Me.FacLay.Size = New System.Drawing.Size(120, 20)
        '
        'BdrLay
        '
        Me.BdrLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BdrLay.Location = New System.Drawing.Point(141, 18)
        Me.BdrLay.Name = "BdrLay"
        Me.BdrLay.Size = New System.Drawing.Size(120, 20)
        '
        'FacTog
        '
        Me.FacTog.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.FacTog.AutoSize = True
        Me.FacTog.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.FacTog.Location = New System.Drawing.Point(106, 99)
        Me.FacTog.Name = "FacTog"
        Me.FacTog.Size = New System.Drawing.Size(15, 14)
        Me.FacTog.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FacLab
        '
        Me.FacLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.FacLab.AutoSize = True
        Me.FacLab.Location = New System.Drawing.Point(51, 99)
        Me.FacLab.Name = "FacLab"
        Me.FacLab.Size = New System.Drawing.Size(36, 13)
        Me.FacLab.Text = "Faces"
        Me.FacLab.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PntLay
        '
        Me.PntLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PntLay.Location = New System.Drawing.Point(141, 122)
        Me.PntLay.Name = "PntLay"
        Me.PntLay.Size = New System.Drawing.Size(120, 20)
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(93, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 15)
        Me.Label1.Text = "Extract"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PntTog
        '
        Me.PntTog.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PntTog.AutoSize = True
        Me.PntTog.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.PntTog.Location = New System.Drawing.Point(106, 125)
        Me.PntTog.Name = "PntTog"
        Me.PntTog.Size = New System.Drawing.Size(15, 14)
        Me.PntTog.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MajLab
        '
        Me.MajLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MajLab.AutoSize = True
        Me.MajLab.Location = New System.Drawing.Point(3, 47)
        Me.MajLab.Name = "MajLab"
        Me.MajLab.Size = New System.Drawing.Size(84, 13)
        Me.MajLab.Text = "Contours (Major)"
        Me.MajLab.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(141, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 15)
        Me.Label2.Text = "Layer"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BdrTog
        '
        Me.BdrTog.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BdrTog.AutoSize = True
        Me.BdrTog.Location = New System.Drawing.Point(106, 21)
        Me.BdrTog.Name = "BdrTog"
        Me.BdrTog.Size = New System.Drawing.Size(15, 14)
        Me.BdrTog.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(267, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 15)
        Me.Label4.Text = "Empty"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BdrLab
        '
        Me.BdrLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.BdrLab.AutoSize = True
        Me.BdrLab.Location = New System.Drawing.Point(49, 21)
        Me.BdrLab.Name = "BdrLab"
        Me.BdrLab.Size = New System.Drawing.Size(38, 13)
        Me.BdrLab.Text = "Border"
        Me.BdrLab.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PntLab
        '
        Me.PntLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.PntLab.AutoSize = True
        Me.PntLab.Location = New System.Drawing.Point(51, 125)
        Me.PntLab.Name = "PntLab"
        Me.PntLab.Size = New System.Drawing.Size(36, 13)
        Me.PntLab.Text = "Points"
        Me.PntLab.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(130, 199)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(221, 33)
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Enabled = False
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(67, 27)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Location = New System.Drawing.Point(76, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(67, 27)
        Me.Cancel.Text = "Cancel"
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.Location = New System.Drawing.Point(149, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(69, 27)
        Me.ShoHlp.Text = "Help ..."
        '
        'SurExtractObjs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(488, 241)
        Me.Controls.Add(Me.FrmLyo)
        Me.MinimumSize = New System.Drawing.Size(450, 260)
        Me.Name = "SurExtractObjs"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Surface Extract"
        Me.FrmLyo.ResumeLayout(False)
        Me.SplCon.Panel1.ResumeLayout(False)
        Me.SplCon.Panel2.ResumeLayout(False)
        Me.SplCon.ResumeLayout(False)
        Me.SurFrm.ResumeLayout(False)
        Me.SurFrm.PerformLayout()
        Me.SurStr.ResumeLayout(False)
        Me.SurStr.PerformLayout()
        Me.SurBar.ResumeLayout(False)
        Me.SurBar.PerformLayout()
        Me.OptFrm.ResumeLayout(False)
        Me.OptFrm.PerformLayout()
        Me.OptLyo.ResumeLayout(False)
        Me.OptLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents SurLst As System.Windows.Forms.ListBox
    Friend WithEvents BdrTog As System.Windows.Forms.CheckBox
    Friend WithEvents SurBar As System.Windows.Forms.ToolStrip
    Friend WithEvents SurAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents SurNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents SplCon As System.Windows.Forms.SplitContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BdrLay As System.Windows.Forms.TextBox
    Friend WithEvents BdrEmp As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents BdrLab As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents FacEmp As System.Windows.Forms.CheckBox
    Friend WithEvents FacLab As System.Windows.Forms.Label
    Friend WithEvents FacTog As System.Windows.Forms.CheckBox
    Friend WithEvents FacLay As System.Windows.Forms.TextBox
    Friend WithEvents PntLab As System.Windows.Forms.Label
    Friend WithEvents PntTog As System.Windows.Forms.CheckBox
    Friend WithEvents PntEmp As System.Windows.Forms.CheckBox
    Friend WithEvents PntLay As System.Windows.Forms.TextBox
    Friend WithEvents MajLab As System.Windows.Forms.Label
    Friend WithEvents MajTog As System.Windows.Forms.CheckBox
    Friend WithEvents MajLay As System.Windows.Forms.TextBox
    Friend WithEvents MinLay As System.Windows.Forms.TextBox
    Friend WithEvents MinLab As System.Windows.Forms.Label
    Friend WithEvents MajEmp As System.Windows.Forms.CheckBox
    Friend WithEvents MinEmp As System.Windows.Forms.CheckBox
    Friend WithEvents MinTog As System.Windows.Forms.CheckBox
    Friend WithEvents OptLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SurStr As System.Windows.Forms.StatusStrip
    Friend WithEvents SurSta As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents OptFrm As System.Windows.Forms.GroupBox
    Friend WithEvents SurFrm As System.Windows.Forms.GroupBox
End Class
