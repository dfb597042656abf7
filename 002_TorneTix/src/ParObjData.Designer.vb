<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParObjData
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParObjData))
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.TabCon = New System.Windows.Forms.TabControl()
        Me.ParPln = New System.Windows.Forms.TabPage()
        Me.ParFrm = New System.Windows.Forms.GroupBox()
        Me.ParLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FldBar = New System.Windows.Forms.ToolStrip()
        Me.FldAll = New System.Windows.Forms.ToolStripButton()
        Me.FldNon = New System.Windows.Forms.ToolStripButton()
        Me.ParLbl = New System.Windows.Forms.Label()
        Me.SitLbl = New System.Windows.Forms.Label()
        Me.SrcSit = New System.Windows.Forms.ComboBox()
        Me.ParPan = New System.Windows.Forms.Panel()
        Me.ParLst = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FldPan = New System.Windows.Forms.Panel()
        Me.FldLst = New System.Windows.Forms.ListBox()
        Me.ParBar = New System.Windows.Forms.ToolStrip()
        Me.ParAll = New System.Windows.Forms.ToolStripButton()
        Me.ParNon = New System.Windows.Forms.ToolStripButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TblNam = New System.Windows.Forms.TextBox()
        Me.PlnPar = New System.Windows.Forms.TabPage()
        Me.PlnFrm = New System.Windows.Forms.GroupBox()
        Me.PlnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.OdtLst = New System.Windows.Forms.ComboBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.OdfLst = New System.Windows.Forms.ListBox()
        Me.OdfBar = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PlnSel = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TarSit = New System.Windows.Forms.ComboBox()
        Me.OutFrm = New System.Windows.Forms.GroupBox()
        Me.OutLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LayLbl = New System.Windows.Forms.Label()
        Me.LayLst = New System.Windows.Forms.ComboBox()
        Me.LayEmp = New System.Windows.Forms.CheckBox()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.TabCon.SuspendLayout()
        Me.ParPln.SuspendLayout()
        Me.ParFrm.SuspendLayout()
        Me.ParLyo.SuspendLayout()
        Me.FldBar.SuspendLayout()
        Me.ParPan.SuspendLayout()
        Me.FldPan.SuspendLayout()
        Me.ParBar.SuspendLayout()
        Me.PlnPar.SuspendLayout()
        Me.PlnFrm.SuspendLayout()
        Me.PlnLyo.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.OdfBar.SuspendLayout()
        Me.OutFrm.SuspendLayout()
        Me.OutLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.TabCon, 0, 0)
        Me.FrmLyo.Controls.Add(Me.OutFrm, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(307, 488)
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
        Me.BtnLyo.Location = New System.Drawing.Point(49, 455)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(208, 30)
        '
        'Accept
        '
        Me.Accept.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Accept.AutoSize = True
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(63, 24)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Cancel.AutoSize = True
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(72, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(63, 24)
        Me.Cancel.Text = "Cancel"
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.AutoSize = True
        Me.ShoHlp.Location = New System.Drawing.Point(141, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(64, 24)
        Me.ShoHlp.Text = "Help ..."
        '
        'TabCon
        '
        Me.TabCon.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.TabCon.Controls.Add(Me.ParPln)
        Me.TabCon.Controls.Add(Me.PlnPar)
        Me.TabCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabCon.Location = New System.Drawing.Point(3, 3)
        Me.TabCon.Name = "TabCon"
        Me.TabCon.SelectedIndex = 0
        Me.TabCon.Size = New System.Drawing.Size(301, 371)
        '
        'ParPln
        '
        Me.ParPln.BackColor = System.Drawing.SystemColors.Control
        Me.ParPln.Controls.Add(Me.ParFrm)
        Me.ParPln.Location = New System.Drawing.Point(4, 25)
        Me.ParPln.Name = "ParPln"
        Me.ParPln.Padding = New System.Windows.Forms.Padding(3)
        Me.ParPln.Size = New System.Drawing.Size(293, 342)
        Me.ParPln.Text = "Parcels > Polylines"
        '
        'ParFrm
        '
        Me.ParFrm.Controls.Add(Me.ParLyo)
        Me.ParFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParFrm.Location = New System.Drawing.Point(3, 3)
        Me.ParFrm.Name = "ParFrm"
        Me.ParFrm.Size = New System.Drawing.Size(287, 336)
        Me.ParFrm.Text = "Parameters"
        '
        'ParLyo
        '
        Me.ParLyo.ColumnCount = 3
        Me.ParLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ParLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ParLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ParLyo.Controls.Add(Me.FldBar, 2, 2)
        Me.ParLyo.Controls.Add(Me.ParLbl, 0, 1)
        Me.ParLyo.Controls.Add(Me.SitLbl, 0, 0)
        Me.ParLyo.Controls.Add(Me.SrcSit, 1, 0)
        Me.ParLyo.Controls.Add(Me.ParPan, 1, 1)
        Me.ParLyo.Controls.Add(Me.Label1, 0, 2)
        Me.ParLyo.Controls.Add(Me.FldPan, 1, 2)
        Me.ParLyo.Controls.Add(Me.ParBar, 2, 1)
        Me.ParLyo.Controls.Add(Me.Label2, 0, 3)
        Me.ParLyo.Controls.Add(Me.TblNam, 1, 3)
        Me.ParLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParLyo.Location = New System.Drawing.Point(3, 16)
        Me.ParLyo.Name = "ParLyo"
        Me.ParLyo.RowCount = 4
        Me.ParLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ParLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.ParLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.ParLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ParLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ParLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ParLyo.Size = New System.Drawing.Size(281, 317)
        '
        'FldBar
        '
        Me.FldBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.FldBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FldAll, Me.FldNon})
        Me.FldBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.FldBar.Location = New System.Drawing.Point(249, 185)
        Me.FldBar.Name = "FldBar"
        Me.FldBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.FldBar.Size = New System.Drawing.Size(32, 67)
        '
        'FldAll
        '
        Me.FldAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FldAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.FldAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.FldAll.Name = "FldAll"
        Me.FldAll.Size = New System.Drawing.Size(30, 20)
        Me.FldAll.Tag = "CHECK1"
        Me.FldAll.Text = "Select All"
        '
        'FldNon
        '
        Me.FldNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FldNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.FldNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.FldNon.Name = "FldNon"
        Me.FldNon.Size = New System.Drawing.Size(30, 20)
        Me.FldNon.Tag = "CHECK0"
        Me.FldNon.Text = "Clear All"
        '
        'ParLbl
        '
        Me.ParLbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ParLbl.AutoSize = True
        Me.ParLbl.Location = New System.Drawing.Point(12, 30)
        Me.ParLbl.Margin = New System.Windows.Forms.Padding(1, 3, 1, 0)
        Me.ParLbl.Name = "ParLbl"
        Me.ParLbl.Size = New System.Drawing.Size(45, 13)
        Me.ParLbl.Text = "Parcels:"
        Me.ParLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SitLbl
        '
        Me.SitLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SitLbl.AutoSize = True
        Me.SitLbl.Location = New System.Drawing.Point(29, 7)
        Me.SitLbl.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.SitLbl.Name = "SitLbl"
        Me.SitLbl.Size = New System.Drawing.Size(28, 13)
        Me.SitLbl.Text = "Site:"
        Me.SitLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SrcSit
        '
        Me.SrcSit.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SrcSit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SrcSit.FormattingEnabled = True
        Me.SrcSit.Location = New System.Drawing.Point(61, 3)
        Me.SrcSit.Name = "SrcSit"
        Me.SrcSit.Size = New System.Drawing.Size(185, 21)
        Me.SrcSit.Sorted = True
        '
        'ParPan
        '
        Me.ParPan.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ParPan.BackColor = System.Drawing.SystemColors.Window
        Me.ParPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ParPan.Controls.Add(Me.ParLst)
        Me.ParPan.Location = New System.Drawing.Point(61, 30)
        Me.ParPan.Name = "ParPan"
        Me.ParPan.Size = New System.Drawing.Size(185, 152)
        '
        'ParLst
        '
        Me.ParLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ParLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParLst.FormattingEnabled = True
        Me.ParLst.Location = New System.Drawing.Point(0, 0)
        Me.ParLst.Name = "ParLst"
        Me.ParLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ParLst.Size = New System.Drawing.Size(181, 148)
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 188)
        Me.Label1.Margin = New System.Windows.Forms.Padding(1, 3, 1, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 13)
        Me.Label1.Text = "Fields:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FldPan
        '
        Me.FldPan.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.FldPan.BackColor = System.Drawing.SystemColors.Window
        Me.FldPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FldPan.Controls.Add(Me.FldLst)
        Me.FldPan.Location = New System.Drawing.Point(61, 188)
        Me.FldPan.Name = "FldPan"
        Me.FldPan.Size = New System.Drawing.Size(185, 99)
        '
        'FldLst
        '
        Me.FldLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.FldLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FldLst.FormattingEnabled = True
        Me.FldLst.Location = New System.Drawing.Point(0, 0)
        Me.FldLst.Name = "FldLst"
        Me.FldLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.FldLst.Size = New System.Drawing.Size(181, 95)
        Me.FldLst.Sorted = True
        '
        'ParBar
        '
        Me.ParBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ParBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ParAll, Me.ParNon})
        Me.ParBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ParBar.Location = New System.Drawing.Point(249, 27)
        Me.ParBar.Name = "ParBar"
        Me.ParBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ParBar.Size = New System.Drawing.Size(32, 48)
        '
        'ParAll
        '
        Me.ParAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ParAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.ParAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ParAll.Name = "ParAll"
        Me.ParAll.Size = New System.Drawing.Size(30, 20)
        Me.ParAll.Tag = "CHECK1"
        Me.ParAll.Text = "Select All"
        '
        'ParNon
        '
        Me.ParNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ParNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.ParNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ParNon.Name = "ParNon"
        Me.ParNon.Size = New System.Drawing.Size(30, 20)
        Me.ParNon.Tag = "CHECK0"
        Me.ParNon.Text = "Clear All"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(1, 297)
        Me.Label2.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.Text = "OD Table:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TblNam
        '
        Me.TblNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TblNam.Location = New System.Drawing.Point(61, 293)
        Me.TblNam.Name = "TblNam"
        Me.TblNam.Size = New System.Drawing.Size(185, 20)
        '
        'PlnPar
        '
        Me.PlnPar.BackColor = System.Drawing.SystemColors.Control
        Me.PlnPar.Controls.Add(Me.PlnFrm)
        Me.PlnPar.Location = New System.Drawing.Point(4, 25)
        Me.PlnPar.Name = "PlnPar"
        Me.PlnPar.Padding = New System.Windows.Forms.Padding(3)
        Me.PlnPar.Size = New System.Drawing.Size(293, 342)
        Me.PlnPar.Text = "Polylines > Parcels"
        '
        'PlnFrm
        '
        Me.PlnFrm.Controls.Add(Me.PlnLyo)
        Me.PlnFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlnFrm.Location = New System.Drawing.Point(3, 3)
        Me.PlnFrm.Name = "PlnFrm"
        Me.PlnFrm.Size = New System.Drawing.Size(287, 336)
        Me.PlnFrm.Text = "Parameters"
        '
        'PlnLyo
        '
        Me.PlnLyo.ColumnCount = 3
        Me.PlnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PlnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PlnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PlnLyo.Controls.Add(Me.Label6, 0, 0)
        Me.PlnLyo.Controls.Add(Me.Label4, 0, 2)
        Me.PlnLyo.Controls.Add(Me.Label5, 0, 1)
        Me.PlnLyo.Controls.Add(Me.OdtLst, 1, 1)
        Me.PlnLyo.Controls.Add(Me.Panel1, 1, 2)
        Me.PlnLyo.Controls.Add(Me.OdfBar, 2, 2)
        Me.PlnLyo.Controls.Add(Me.Label7, 0, 3)
        Me.PlnLyo.Controls.Add(Me.PlnSel, 2, 0)
        Me.PlnLyo.Controls.Add(Me.Label8, 1, 0)
        Me.PlnLyo.Controls.Add(Me.TarSit, 1, 3)
        Me.PlnLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlnLyo.Location = New System.Drawing.Point(3, 16)
        Me.PlnLyo.Name = "PlnLyo"
        Me.PlnLyo.RowCount = 4
        Me.PlnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PlnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PlnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PlnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PlnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PlnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PlnLyo.Size = New System.Drawing.Size(281, 317)
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(11, 6)
        Me.Label6.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(51, 13)
        Me.Label6.Text = "Polylines:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 56)
        Me.Label4.Margin = New System.Windows.Forms.Padding(1, 3, 1, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.Text = "OD Fields:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 33)
        Me.Label5.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 13)
        Me.Label5.Text = "OD Table:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OdtLst
        '
        Me.OdtLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OdtLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OdtLst.FormattingEnabled = True
        Me.OdtLst.Location = New System.Drawing.Point(66, 29)
        Me.OdtLst.Name = "OdtLst"
        Me.OdtLst.Size = New System.Drawing.Size(188, 21)
        Me.OdtLst.Sorted = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.OdfLst)
        Me.Panel1.Location = New System.Drawing.Point(66, 56)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(188, 231)
        '
        'OdfLst
        '
        Me.OdfLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.OdfLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OdfLst.FormattingEnabled = True
        Me.OdfLst.Location = New System.Drawing.Point(0, 0)
        Me.OdfLst.Name = "OdfLst"
        Me.OdfLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.OdfLst.Size = New System.Drawing.Size(184, 227)
        '
        'OdfBar
        '
        Me.OdfBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.OdfBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton3, Me.ToolStripButton4})
        Me.OdfBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.OdfBar.Location = New System.Drawing.Point(257, 53)
        Me.OdfBar.Name = "OdfBar"
        Me.OdfBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.OdfBar.Size = New System.Drawing.Size(24, 48)
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(22, 20)
        Me.ToolStripButton3.Text = "Select All"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(22, 20)
        Me.ToolStripButton4.Text = "Clear All"
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(1, 297)
        Me.Label7.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(61, 13)
        Me.Label7.Text = "Parcel Site:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PlnSel
        '
        Me.PlnSel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PlnSel.Location = New System.Drawing.Point(260, 3)
        Me.PlnSel.Name = "PlnSel"
        Me.PlnSel.Size = New System.Drawing.Size(18, 20)
        Me.PlnSel.Text = "<"
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(98, 8)
        Me.Label8.Margin = New System.Windows.Forms.Padding(1, 3, 1, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(123, 13)
        Me.Label8.Text = "(Containing Object Data)"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TarSit
        '
        Me.TarSit.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarSit.FormattingEnabled = True
        Me.TarSit.Location = New System.Drawing.Point(66, 293)
        Me.TarSit.Name = "TarSit"
        Me.TarSit.Size = New System.Drawing.Size(188, 21)
        Me.TarSit.Sorted = True
        '
        'OutFrm
        '
        Me.OutFrm.AutoSize = True
        Me.OutFrm.Controls.Add(Me.OutLyo)
        Me.OutFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OutFrm.Location = New System.Drawing.Point(3, 380)
        Me.OutFrm.Name = "OutFrm"
        Me.OutFrm.Size = New System.Drawing.Size(301, 69)
        Me.OutFrm.Text = "Output"
        '
        'OutLyo
        '
        Me.OutLyo.AutoSize = True
        Me.OutLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OutLyo.ColumnCount = 2
        Me.OutLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OutLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OutLyo.Controls.Add(Me.LayLbl, 0, 0)
        Me.OutLyo.Controls.Add(Me.LayLst, 1, 0)
        Me.OutLyo.Controls.Add(Me.LayEmp, 1, 1)
        Me.OutLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OutLyo.Location = New System.Drawing.Point(3, 16)
        Me.OutLyo.Name = "OutLyo"
        Me.OutLyo.RowCount = 2
        Me.OutLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OutLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OutLyo.Size = New System.Drawing.Size(295, 50)
        '
        'LayLbl
        '
        Me.LayLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LayLbl.AutoSize = True
        Me.LayLbl.Location = New System.Drawing.Point(1, 7)
        Me.LayLbl.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.LayLbl.Name = "LayLbl"
        Me.LayLbl.Size = New System.Drawing.Size(36, 13)
        Me.LayLbl.Text = "Layer:"
        Me.LayLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LayLst
        '
        Me.LayLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayLst.FormattingEnabled = True
        Me.LayLst.Location = New System.Drawing.Point(41, 3)
        Me.LayLst.Name = "LayLst"
        Me.LayLst.Size = New System.Drawing.Size(251, 21)
        Me.LayLst.Sorted = True
        '
        'LayEmp
        '
        Me.LayEmp.AutoSize = True
        Me.LayEmp.Location = New System.Drawing.Point(41, 30)
        Me.LayEmp.Name = "LayEmp"
        Me.LayEmp.Size = New System.Drawing.Size(175, 17)
        Me.LayEmp.Text = "Empty Contents of Target Layer"
        '
        'ParObjData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(313, 491)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(250, 350)
        Me.Name = "ParObjData"
        Me.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Parcel Object Data"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.BtnLyo.PerformLayout()
        Me.TabCon.ResumeLayout(False)
        Me.ParPln.ResumeLayout(False)
        Me.ParFrm.ResumeLayout(False)
        Me.ParLyo.ResumeLayout(False)
        Me.ParLyo.PerformLayout()
        Me.FldBar.ResumeLayout(False)
        Me.FldBar.PerformLayout()
        Me.ParPan.ResumeLayout(False)
        Me.FldPan.ResumeLayout(False)
        Me.ParBar.ResumeLayout(False)
        Me.ParBar.PerformLayout()
        Me.PlnPar.ResumeLayout(False)
        Me.PlnFrm.ResumeLayout(False)
        Me.PlnLyo.ResumeLayout(False)
        Me.PlnLyo.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.OdfBar.ResumeLayout(False)
        Me.OdfBar.PerformLayout()
        Me.OutFrm.ResumeLayout(False)
        Me.OutFrm.PerformLayout()
        Me.OutLyo.ResumeLayout(False)
        Me.OutLyo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents TabCon As System.Windows.Forms.TabControl
    Friend WithEvents ParPln As System.Windows.Forms.TabPage
    Friend WithEvents PlnPar As System.Windows.Forms.TabPage
    Friend WithEvents ParFrm As System.Windows.Forms.GroupBox
    Friend WithEvents ParLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SitLbl As System.Windows.Forms.Label
    Friend WithEvents SrcSit As System.Windows.Forms.ComboBox
    Friend WithEvents ParLbl As System.Windows.Forms.Label
    Friend WithEvents ParLst As System.Windows.Forms.ListBox
    Friend WithEvents ParPan As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FldPan As System.Windows.Forms.Panel
    Friend WithEvents FldLst As System.Windows.Forms.ListBox
    Friend WithEvents ParBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ParAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ParNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents FldBar As System.Windows.Forms.ToolStrip
    Friend WithEvents FldAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents FldNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents LayLbl As System.Windows.Forms.Label
    Friend WithEvents LayLst As System.Windows.Forms.ComboBox
    Friend WithEvents LayEmp As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TblNam As System.Windows.Forms.TextBox
    Friend WithEvents PlnFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PlnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents OdtLst As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents OdfLst As System.Windows.Forms.ListBox
    Friend WithEvents OdfBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PlnSel As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TarSit As System.Windows.Forms.ComboBox
    Friend WithEvents OutFrm As System.Windows.Forms.GroupBox
    Friend WithEvents OutLyo As System.Windows.Forms.TableLayoutPanel

End Class
