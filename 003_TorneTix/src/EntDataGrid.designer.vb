<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EntDataGrid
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EntDataGrid))
        Me.SplCon = New System.Windows.Forms.SplitContainer()
        Me.TabFrm = New System.Windows.Forms.GroupBox()
        Me.LftLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FldLbl = New System.Windows.Forms.Label()
        Me.FldLst = New System.Windows.Forms.ListBox()
        Me.AddLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ColTyp = New System.Windows.Forms.ComboBox()
        Me.SngNam = New System.Windows.Forms.TextBox()
        Me.TblNam = New System.Windows.Forms.ComboBox()
        Me.SngStr = New System.Windows.Forms.ToolStrip()
        Me.ColAdd = New System.Windows.Forms.ToolStripButton()
        Me.ColObj = New System.Windows.Forms.ToolStripButton()
        Me.FldBar = New System.Windows.Forms.ToolStrip()
        Me.ColDel = New System.Windows.Forms.ToolStripButton()
        Me.ColRen = New System.Windows.Forms.ToolStripButton()
        Me.PrpLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PrpLst = New System.Windows.Forms.ListBox()
        Me.PrpStr = New System.Windows.Forms.ToolStrip()
        Me.PrpAdd = New System.Windows.Forms.ToolStripButton()
        Me.PrpObj = New System.Windows.Forms.ToolStripButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TblBar = New System.Windows.Forms.ToolStrip()
        Me.DatOnl = New System.Windows.Forms.ToolStripButton()
        Me.RgtFrm = New System.Windows.Forms.GroupBox()
        Me.RgtLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.DatBar = New System.Windows.Forms.ToolStrip()
        Me.TbrZom = New System.Windows.Forms.ToolStripButton()
        Me.HorOne = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrAsc = New System.Windows.Forms.ToolStripButton()
        Me.TbrDes = New System.Windows.Forms.ToolStripButton()
        Me.HorTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.HorThr = New System.Windows.Forms.ToolStripSeparator()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.TopBar = New System.Windows.Forms.ToolStrip()
        Me.Accept = New System.Windows.Forms.ToolStripButton()
        Me.Cancel = New System.Windows.Forms.ToolStripButton()
        Me.VerOne = New System.Windows.Forms.ToolStripSeparator()
        Me.DatTyp = New System.Windows.Forms.ToolStripComboBox()
        Me.DatIni = New System.Windows.Forms.ToolStripButton()
        Me.VerTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.DatImp = New System.Windows.Forms.ToolStripButton()
        Me.DatExp = New System.Windows.Forms.ToolStripButton()
        Me.VerThr = New System.Windows.Forms.ToolStripSeparator()
        Me.ActLbl = New System.Windows.Forms.ToolStripLabel()
        Me.ActLst = New System.Windows.Forms.ToolStripComboBox()
        Me.LabOne = New System.Windows.Forms.ToolStripLabel()
        Me.ValOne = New System.Windows.Forms.ToolStripTextBox()
        Me.LabTwo = New System.Windows.Forms.ToolStripLabel()
        Me.ValTwo = New System.Windows.Forms.ToolStripTextBox()
        Me.CmdBeg = New System.Windows.Forms.ToolStripButton()
        Me.WrkGrd = New System.Windows.Forms.DataGridView()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TooTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SplCon.Panel1.SuspendLayout()
        Me.SplCon.Panel2.SuspendLayout()
        Me.SplCon.SuspendLayout()
        Me.TabFrm.SuspendLayout()
        Me.LftLyo.SuspendLayout()
        Me.AddLyo.SuspendLayout()
        Me.SngStr.SuspendLayout()
        Me.FldBar.SuspendLayout()
        Me.PrpLyo.SuspendLayout()
        Me.PrpStr.SuspendLayout()
        Me.TblBar.SuspendLayout()
        Me.RgtFrm.SuspendLayout()
        Me.RgtLyo.SuspendLayout()
        Me.DatBar.SuspendLayout()
        Me.TopBar.SuspendLayout()
        Me.SuspendLayout()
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
        Me.SplCon.Panel1.Controls.Add(Me.TabFrm)
        '
        'SplCon.Panel2
        '
        Me.SplCon.Panel2.Controls.Add(Me.RgtFrm)
        Me.SplCon.Size = New System.Drawing.Size(868, 535)
        Me.SplCon.SplitterDistance = 180
        '
        'TabFrm
        '
        Me.TabFrm.Controls.Add(Me.LftLyo)
        Me.TabFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabFrm.Location = New System.Drawing.Point(0, 0)
        Me.TabFrm.Name = "TabFrm"
        Me.TabFrm.Size = New System.Drawing.Size(180, 535)
        Me.TabFrm.Text = "Table Control"
        '
        'LftLyo
        '
        Me.LftLyo.AutoSize = True
        Me.LftLyo.ColumnCount = 2
        Me.LftLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LftLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.LftLyo.Controls.Add(Me.FldLbl, 0, 1)
        Me.LftLyo.Controls.Add(Me.FldLst, 0, 2)
        Me.LftLyo.Controls.Add(Me.AddLyo, 0, 4)
        Me.LftLyo.Controls.Add(Me.TblNam, 0, 0)
        Me.LftLyo.Controls.Add(Me.SngStr, 1, 4)
        Me.LftLyo.Controls.Add(Me.FldBar, 1, 2)
        Me.LftLyo.Controls.Add(Me.PrpLyo, 0, 6)
        Me.LftLyo.Controls.Add(Me.PrpStr, 1, 6)
        Me.LftLyo.Controls.Add(Me.Label4, 0, 5)
        Me.LftLyo.Controls.Add(Me.Label5, 0, 3)
        Me.LftLyo.Controls.Add(Me.TblBar, 1, 0)
        Me.LftLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LftLyo.Location = New System.Drawing.Point(3, 16)
        Me.LftLyo.Name = "LftLyo"
        Me.LftLyo.RowCount = 7
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.LftLyo.Size = New System.Drawing.Size(174, 516)
        '
        'FldLbl
        '
        Me.FldLbl.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.FldLbl.AutoSize = True
        Me.FldLbl.Location = New System.Drawing.Point(3, 29)
        Me.FldLbl.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.FldLbl.Name = "FldLbl"
        Me.FldLbl.Size = New System.Drawing.Size(67, 13)
        Me.FldLbl.Text = "Table Fields:"
        '
        'FldLst
        '
        Me.FldLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FldLst.FormattingEnabled = True
        Me.FldLst.Location = New System.Drawing.Point(3, 46)
        Me.FldLst.Name = "FldLst"
        Me.FldLst.Size = New System.Drawing.Size(145, 228)
        '
        'AddLyo
        '
        Me.AddLyo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddLyo.AutoSize = True
        Me.AddLyo.ColumnCount = 2
        Me.AddLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.AddLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.AddLyo.Controls.Add(Me.Label1, 0, 0)
        Me.AddLyo.Controls.Add(Me.Label2, 0, 1)
        Me.AddLyo.Controls.Add(Me.ColTyp, 1, 1)
        Me.AddLyo.Controls.Add(Me.SngNam, 1, 0)
        Me.AddLyo.Location = New System.Drawing.Point(3, 294)
        Me.AddLyo.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.AddLyo.Name = "AddLyo"
        Me.AddLyo.RowCount = 2
        Me.AddLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AddLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.AddLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.AddLyo.Size = New System.Drawing.Size(145, 47)
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 4)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.Text = "Name:"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 28)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 13)
        Me.Label2.Text = "Type:"
        '
        'ColTyp
        '
        Me.ColTyp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColTyp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ColTyp.FormattingEnabled = True
        Me.ColTyp.Items.AddRange(New Object() {"Double", "Integer", "String"})
        Me.ColTyp.Location = New System.Drawing.Point(46, 24)
        Me.ColTyp.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ColTyp.Name = "ColTyp"
        Me.ColTyp.Size = New System.Drawing.Size(97, 21)
        '
        'SngNam
        '
        Me.SngNam.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SngNam.Location = New System.Drawing.Point(46, 1)
        Me.SngNam.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.SngNam.Name = "SngNam"
        Me.SngNam.Size = New System.Drawing.Size(97, 20)
        '
        'TblNam
        '
        Me.TblNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TblNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TblNam.FormattingEnabled = True
        Me.TblNam.Location = New System.Drawing.Point(3, 3)
        Me.TblNam.Name = "TblNam"
        Me.TblNam.Size = New System.Drawing.Size(145, 21)
        '
        'SngStr
        '
        Me.SngStr.Dock = System.Windows.Forms.DockStyle.None
        Me.SngStr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.SngStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ColAdd, Me.ColObj})
        Me.SngStr.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.SngStr.Location = New System.Drawing.Point(151, 293)
        Me.SngStr.Name = "SngStr"
        Me.SngStr.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.SngStr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.SngStr.Size = New System.Drawing.Size(23, 51)
        '
        'ColAdd
        '
        Me.ColAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ColAdd.Image = My.Resources.Resources.ACCEPT_DK
        Me.ColAdd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ColAdd.Name = "ColAdd"
        Me.ColAdd.Size = New System.Drawing.Size(22, 20)
        Me.ColAdd.Tag = "ACCEPT"
        Me.ColAdd.Text = "Add Column"
        '
        'ColObj
        '
        Me.ColObj.CheckOnClick = True
        Me.ColObj.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ColObj.Image = My.Resources.Resources.ADD_DK
        Me.ColObj.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ColObj.Name = "ColObj"
        Me.ColObj.Size = New System.Drawing.Size(22, 20)
        Me.ColObj.Tag = "ADD"
        Me.ColObj.Text = "Add Data To Objects"
        '
        'FldBar
        '
        Me.FldBar.Dock = System.Windows.Forms.DockStyle.None
        Me.FldBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.FldBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ColDel, Me.ColRen})
        Me.FldBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.FldBar.Location = New System.Drawing.Point(151, 43)
        Me.FldBar.Name = "FldBar"
        Me.FldBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.FldBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.FldBar.Size = New System.Drawing.Size(23, 51)
        '
        'ColDel
        '
        Me.ColDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ColDel.Image = My.Resources.Resources.DELETE_DK
        Me.ColDel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ColDel.Name = "ColDel"
        Me.ColDel.Size = New System.Drawing.Size(22, 20)
        Me.ColDel.Tag = "DELETE"
        Me.ColDel.Text = "Delete Column"
        '
        'ColRen
        '
        Me.ColRen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ColRen.Image = My.Resources.Resources.RENAME_DK
        Me.ColRen.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ColRen.Name = "ColRen"
        Me.ColRen.Size = New System.Drawing.Size(22, 20)
        Me.ColRen.Tag = "RENAME"
        Me.ColRen.Text = "Rename Column"
        '
        'PrpLyo
        '
        Me.PrpLyo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrpLyo.AutoSize = True
        Me.PrpLyo.ColumnCount = 2
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrpLyo.Controls.Add(Me.Label8, 0, 0)
        Me.PrpLyo.Controls.Add(Me.PrpLst, 1, 0)
        Me.PrpLyo.Location = New System.Drawing.Point(3, 361)
        Me.PrpLyo.Margin = New System.Windows.Forms.Padding(3, 1, 3, 3)
        Me.PrpLyo.Name = "PrpLyo"
        Me.PrpLyo.RowCount = 1
        Me.PrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.PrpLyo.Size = New System.Drawing.Size(145, 152)
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 6)
        Me.Label8.Margin = New System.Windows.Forms.Padding(3, 6, 3, 1)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(38, 13)
        Me.Label8.Text = "Name:"
        '
        'PrpLst
        '
        Me.PrpLst.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrpLst.FormattingEnabled = True
        Me.PrpLst.Location = New System.Drawing.Point(47, 3)
        Me.PrpLst.Name = "PrpLst"
        Me.PrpLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.PrpLst.Size = New System.Drawing.Size(95, 134)
        Me.PrpLst.Sorted = True
        '
        'PrpStr
        '
        Me.PrpStr.Dock = System.Windows.Forms.DockStyle.None
        Me.PrpStr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.PrpStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrpAdd, Me.PrpObj})
        Me.PrpStr.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.PrpStr.Location = New System.Drawing.Point(151, 360)
        Me.PrpStr.Name = "PrpStr"
        Me.PrpStr.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.PrpStr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.PrpStr.Size = New System.Drawing.Size(23, 51)
        '
        'PrpAdd
        '
        Me.PrpAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrpAdd.Image = My.Resources.Resources.ACCEPT_DK
        Me.PrpAdd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.PrpAdd.Name = "PrpAdd"
        Me.PrpAdd.Size = New System.Drawing.Size(22, 20)
        Me.PrpAdd.Tag = "ACCEPT"
        Me.PrpAdd.Text = "Add Properties"
        '
        'PrpObj
        '
        Me.PrpObj.CheckOnClick = True
        Me.PrpObj.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrpObj.Image = My.Resources.Resources.ADD_DK
        Me.PrpObj.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.PrpObj.Name = "PrpObj"
        Me.PrpObj.Size = New System.Drawing.Size(22, 20)
        Me.PrpObj.Tag = "ADD"
        Me.PrpObj.Text = "Add Data To Objects"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.Location = New System.Drawing.Point(3, 345)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3, 1, 3, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(145, 15)
        Me.Label4.Text = "Property Add:"
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.Location = New System.Drawing.Point(3, 278)
        Me.Label5.Margin = New System.Windows.Forms.Padding(3, 1, 3, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(145, 15)
        Me.Label5.Text = "Column Add:"
        '
        'TblBar
        '
        Me.TblBar.Dock = System.Windows.Forms.DockStyle.None
        Me.TblBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TblBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DatOnl})
        Me.TblBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.TblBar.Location = New System.Drawing.Point(151, 0)
        Me.TblBar.Name = "TblBar"
        Me.TblBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.TblBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TblBar.Size = New System.Drawing.Size(23, 28)
        '
        'DatOnl
        '
        Me.DatOnl.CheckOnClick = True
        Me.DatOnl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DatOnl.Image = My.Resources.Resources.ETCETERA_DK
        Me.DatOnl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DatOnl.Name = "DatOnl"
        Me.DatOnl.Size = New System.Drawing.Size(22, 20)
        Me.DatOnl.Tag = "ETCETERA"
        Me.DatOnl.Text = "Must Contain Existing Data"
        '
        'RgtFrm
        '
        Me.RgtFrm.Controls.Add(Me.RgtLyo)
        Me.RgtFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RgtFrm.Location = New System.Drawing.Point(0, 0)
        Me.RgtFrm.Name = "RgtFrm"
        Me.RgtFrm.Size = New System.Drawing.Size(684, 535)
        Me.RgtFrm.Text = "Data Grid Editor"
        '
        'RgtLyo
        '
        Me.RgtLyo.ColumnCount = 2
        Me.RgtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.RgtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.RgtLyo.Controls.Add(Me.DatBar, 1, 1)
        Me.RgtLyo.Controls.Add(Me.TopBar, 0, 0)
        Me.RgtLyo.Controls.Add(Me.WrkGrd, 0, 1)
        Me.RgtLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RgtLyo.Location = New System.Drawing.Point(3, 16)
        Me.RgtLyo.Name = "RgtLyo"
        Me.RgtLyo.RowCount = 2
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.RgtLyo.Size = New System.Drawing.Size(678, 516)
        '
        'DatBar
        '
        Me.DatBar.Dock = System.Windows.Forms.DockStyle.None
        Me.DatBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.DatBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrZom, Me.HorOne, Me.TbrAsc, Me.TbrDes, Me.HorTwo, Me.TbrCpy, Me.TbrSav, Me.TbrPrt, Me.TbrTbl, Me.TbrExl, Me.TbrWrd, Me.HorThr, Me.ShoHlp})
        Me.DatBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.DatBar.Location = New System.Drawing.Point(655, 26)
        Me.DatBar.Name = "DatBar"
        Me.DatBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.DatBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.DatBar.Size = New System.Drawing.Size(23, 253)
        '
        'TbrZom
        '
        Me.TbrZom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrZom.Image = My.Resources.Resources.ZOOMOBJ_DK
        Me.TbrZom.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrZom.Name = "TbrZom"
        Me.TbrZom.Size = New System.Drawing.Size(22, 20)
        Me.TbrZom.Tag = "ZOOMOBJ"
        Me.TbrZom.Text = "Zoom Object"
        '
        'HorOne
        '
        Me.HorOne.Name = "HorOne"
        Me.HorOne.Size = New System.Drawing.Size(22, 6)
        '
        'TbrAsc
        '
        Me.TbrAsc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrAsc.Image = My.Resources.Resources.SORTASC_DK
        Me.TbrAsc.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrAsc.Name = "TbrAsc"
        Me.TbrAsc.Size = New System.Drawing.Size(22, 20)
        Me.TbrAsc.Tag = "SORTASC"
        Me.TbrAsc.Text = "Sort Ascending"
        '
        'TbrDes
        '
        Me.TbrDes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrDes.Image = My.Resources.Resources.SORTDES_DK
        Me.TbrDes.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrDes.Name = "TbrDes"
        Me.TbrDes.Size = New System.Drawing.Size(22, 20)
        Me.TbrDes.Tag = "SORTDES"
        Me.TbrDes.Text = "Sort Descending"
        '
        'HorTwo
        '
        Me.HorTwo.Name = "HorTwo"
        Me.HorTwo.Size = New System.Drawing.Size(22, 6)
        '
        'TbrCpy
        '
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = My.Resources.Resources.COPY_DK
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(22, 20)
        Me.TbrCpy.Tag = "COPY"
        Me.TbrCpy.Text = "Copy to Clipboard"
        '
        'TbrSav
        '
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = My.Resources.Resources.SAVE_DK
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(22, 20)
        Me.TbrSav.Tag = "SAVE"
        Me.TbrSav.Text = "Save"
        '
        'TbrPrt
        '
        Me.TbrPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPrt.Image = My.Resources.Resources.PRINT_DK
        Me.TbrPrt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrPrt.Name = "TbrPrt"
        Me.TbrPrt.Size = New System.Drawing.Size(22, 20)
        Me.TbrPrt.Tag = "PRINT"
        Me.TbrPrt.Text = "Print"
        '
        'TbrTbl
        '
        Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrTbl.Image = My.Resources.Resources.CAD_DK
        Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrTbl.Name = "TbrTbl"
        Me.TbrTbl.Size = New System.Drawing.Size(22, 20)
        Me.TbrTbl.Tag = "CAD"
        Me.TbrTbl.Text = "Place as Table"
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = My.Resources.Resources.EXCEL_DK
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(22, 20)
        Me.TbrExl.Tag = "EXCEL"
        Me.TbrExl.Text = "Export To Excel"
        '
        'TbrWrd
        '
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = My.Resources.Resources.WORD_DK
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(22, 20)
        Me.TbrWrd.Tag = "WORD"
        Me.TbrWrd.Text = "Export to Word"
        '
        'HorThr
        '
        Me.HorThr.Name = "HorThr"
        Me.HorThr.Size = New System.Drawing.Size(22, 6)
        '
        'ShoHlp
        '
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = My.Resources.Resources.HELP_DK
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(22, 20)
        Me.ShoHlp.Tag = "HELP"
        Me.ShoHlp.Text = "Show Help"
        '
        'TopBar
        '
        Me.TopBar.Dock = System.Windows.Forms.DockStyle.None
        Me.TopBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TopBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Accept, Me.Cancel, Me.VerOne, Me.DatTyp, Me.DatIni, Me.VerTwo, Me.DatImp, Me.DatExp, Me.VerThr, Me.ActLbl, Me.ActLst, Me.LabOne, Me.ValOne, Me.LabTwo, Me.ValTwo, Me.CmdBeg})
        Me.TopBar.Location = New System.Drawing.Point(0, 0)
        Me.TopBar.Name = "TopBar"
        Me.TopBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.TopBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TopBar.Size = New System.Drawing.Size(655, 26)
        '
        'Accept
        '
        Me.Accept.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Accept.Image = My.Resources.Resources.ACCEPT_DK
        Me.Accept.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(23, 20)
        Me.Accept.Tag = "ACCEPT"
        Me.Accept.Text = "Accept"
        '
        'Cancel
        '
        Me.Cancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Cancel.Image = My.Resources.Resources.CANCEL_DK
        Me.Cancel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(23, 20)
        Me.Cancel.Tag = "CANCEL"
        Me.Cancel.Text = "Cancel"
        '
        'VerOne
        '
        Me.VerOne.Name = "VerOne"
        Me.VerOne.Size = New System.Drawing.Size(6, 23)
        '
        'DatTyp
        '
        Me.DatTyp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DatTyp.Name = "DatTyp"
        Me.DatTyp.Size = New System.Drawing.Size(120, 23)
        Me.DatTyp.Sorted = True
        '
        'DatIni
        '
        Me.DatIni.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DatIni.Image = My.Resources.Resources.INFO_DK
        Me.DatIni.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DatIni.Name = "DatIni"
        Me.DatIni.Size = New System.Drawing.Size(23, 20)
        Me.DatIni.Tag = "INFO"
        Me.DatIni.Text = "Initialize New Objects"
        '
        'VerTwo
        '
        Me.VerTwo.Name = "VerTwo"
        Me.VerTwo.Size = New System.Drawing.Size(6, 23)
        '
        'DatImp
        '
        Me.DatImp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DatImp.Image = My.Resources.Resources.IMPORT_DK
        Me.DatImp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DatImp.Name = "DatImp"
        Me.DatImp.Size = New System.Drawing.Size(23, 20)
        Me.DatImp.Tag = "IMPORT"
        Me.DatImp.Text = "Import Data"
        '
        'DatExp
        '
        Me.DatExp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DatExp.Image = My.Resources.Resources.EXPORT_DK
        Me.DatExp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DatExp.Name = "DatExp"
        Me.DatExp.Size = New System.Drawing.Size(23, 20)
        Me.DatExp.Tag = "EXPORT"
        Me.DatExp.Text = "Export Data"
        '
        'VerThr
        '
        Me.VerThr.Name = "VerThr"
        Me.VerThr.Size = New System.Drawing.Size(6, 23)
        '
        'ActLbl
        '
        Me.ActLbl.Name = "ActLbl"
        Me.ActLbl.Size = New System.Drawing.Size(45, 20)
        Me.ActLbl.Text = "Action:"
        '
        'ActLst
        '
        Me.ActLst.AutoSize = False
        Me.ActLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ActLst.Items.AddRange(New Object() {"Find Fragment", "---------------", "Add Value", "Subtract Value", "Multiply Value", "Divide Value", "Invert Value", "Round Value", "---------------", "Upper Case", "Lower Case", "Sentence Case", "Title Case", "Find/Replace", "Prefix/Suffix", "Set String", "---------------", "Select Content", "Select Range"})
        Me.ActLst.Name = "ActLst"
        Me.ActLst.Size = New System.Drawing.Size(115, 23)
        '
        'LabOne
        '
        Me.LabOne.Name = "LabOne"
        Me.LabOne.Size = New System.Drawing.Size(38, 20)
        Me.LabOne.Text = "Value:"
        '
        'ValOne
        '
        Me.ValOne.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ValOne.Name = "ValOne"
        Me.ValOne.Size = New System.Drawing.Size(66, 23)
        '
        'LabTwo
        '
        Me.LabTwo.Name = "LabTwo"
        Me.LabTwo.Size = New System.Drawing.Size(38, 20)
        Me.LabTwo.Text = "Value:"
        '
        'ValTwo
        '
        Me.ValTwo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ValTwo.Name = "ValTwo"
        Me.ValTwo.Size = New System.Drawing.Size(66, 23)
        '
        'CmdBeg
        '
        Me.CmdBeg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CmdBeg.Image = My.Resources.Resources.COG_DK
        Me.CmdBeg.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CmdBeg.Name = "CmdBeg"
        Me.CmdBeg.Size = New System.Drawing.Size(23, 20)
        Me.CmdBeg.Tag = "COG"
        Me.CmdBeg.Text = "Process Command"
        '
        'WrkGrd
        '
        Me.WrkGrd.AllowUserToAddRows = False
        Me.WrkGrd.AllowUserToDeleteRows = False
        Me.WrkGrd.AllowUserToOrderColumns = True
        Me.WrkGrd.AllowUserToResizeRows = False
        Me.WrkGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.WrkGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WrkGrd.Location = New System.Drawing.Point(3, 29)
        Me.WrkGrd.Name = "WrkGrd"
        Me.WrkGrd.RowHeadersWidth = 26
        Me.WrkGrd.Size = New System.Drawing.Size(649, 484)
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(200, 100)
        '
        'EntDataGrid
        '
        Me.ClientSize = New System.Drawing.Size(874, 541)
        Me.Controls.Add(Me.SplCon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 200)
        Me.Name = "EntDataGrid"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Entity Data Manager"
        Me.SplCon.Panel1.ResumeLayout(False)
        Me.SplCon.Panel2.ResumeLayout(False)
        Me.SplCon.ResumeLayout(False)
        Me.TabFrm.ResumeLayout(False)
        Me.TabFrm.PerformLayout()
        Me.LftLyo.ResumeLayout(False)
        Me.LftLyo.PerformLayout()
        Me.AddLyo.ResumeLayout(False)
        Me.AddLyo.PerformLayout()
        Me.SngStr.ResumeLayout(False)
        Me.SngStr.PerformLayout()
        Me.FldBar.ResumeLayout(False)
        Me.FldBar.PerformLayout()
        Me.PrpLyo.ResumeLayout(False)
        Me.PrpLyo.PerformLayout()
        Me.PrpStr.ResumeLayout(False)
        Me.PrpStr.PerformLayout()
        Me.TblBar.ResumeLayout(False)
        Me.TblBar.PerformLayout()
        Me.RgtFrm.ResumeLayout(False)
        Me.RgtLyo.ResumeLayout(False)
        Me.RgtLyo.PerformLayout()
        Me.DatBar.ResumeLayout(False)
        Me.DatBar.PerformLayout()
        Me.TopBar.ResumeLayout(False)
        Me.TopBar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WrkGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TopBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ActLbl As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ActLst As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents LabOne As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ValOne As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents LabTwo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ValTwo As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents CmdBeg As System.Windows.Forms.ToolStripButton
    Friend WithEvents DatBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrZom As System.Windows.Forms.ToolStripButton
    Friend WithEvents HorOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents SplCon As System.Windows.Forms.SplitContainer
    Friend WithEvents TabFrm As System.Windows.Forms.GroupBox
    Friend WithEvents LftLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents RgtFrm As System.Windows.Forms.GroupBox
    Friend WithEvents RgtLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FldLbl As System.Windows.Forms.Label
    Friend WithEvents FldLst As System.Windows.Forms.ListBox
    Friend WithEvents AddLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TblNam As System.Windows.Forms.ComboBox
    Friend WithEvents TbrAsc As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrDes As System.Windows.Forms.ToolStripButton
    Friend WithEvents HorTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents VerTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ColTyp As System.Windows.Forms.ComboBox
    Friend WithEvents HorThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TooTip As System.Windows.Forms.ToolTip
    Friend WithEvents VerOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Accept As System.Windows.Forms.ToolStripButton
    Friend WithEvents Cancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents FldBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ColDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ColRen As System.Windows.Forms.ToolStripButton
    Friend WithEvents SngStr As System.Windows.Forms.ToolStrip
    Friend WithEvents ColObj As System.Windows.Forms.ToolStripButton
    Friend WithEvents ColAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrpLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents PrpLst As System.Windows.Forms.ListBox
    Friend WithEvents PrpStr As System.Windows.Forms.ToolStrip
    Friend WithEvents PrpAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrpObj As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SngNam As System.Windows.Forms.TextBox
    Friend WithEvents DatImp As System.Windows.Forms.ToolStripButton
    Friend WithEvents DatExp As System.Windows.Forms.ToolStripButton
    Friend WithEvents VerThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DatIni As System.Windows.Forms.ToolStripButton
    Friend WithEvents DatTyp As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents TblBar As System.Windows.Forms.ToolStrip
    Friend WithEvents DatOnl As System.Windows.Forms.ToolStripButton

End Class
