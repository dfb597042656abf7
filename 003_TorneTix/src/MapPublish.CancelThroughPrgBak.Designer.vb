Partial Class MapPublish
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TabCon = New System.Windows.Forms.TabControl()
        Me.HorLin = New System.Windows.Forms.GroupBox()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.PrgBak = New System.Windows.Forms.Button()
        Me.PrgFor = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.TabBeg = New System.Windows.Forms.TabPage()
        Me.BegLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BegPan = New System.Windows.Forms.Panel()
        Me.BegLbl = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.OutKml = New System.Windows.Forms.RadioButton()
        Me.OutGmp = New System.Windows.Forms.RadioButton()
        Me.OutLea = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FilNam = New System.Windows.Forms.TextBox()
        Me.FilSel = New System.Windows.Forms.Button()
        Me.GmpLb1 = New System.Windows.Forms.Label()
        Me.GmpKey = New System.Windows.Forms.TextBox()
        Me.GmpBro = New System.Windows.Forms.Button()
        Me.GmpLb2 = New System.Windows.Forms.Label()
        Me.GmpOpt = New System.Windows.Forms.ComboBox()
        Me.ImgPan = New System.Windows.Forms.Panel()
        Me.TabGeo = New System.Windows.Forms.TabPage()
        Me.GeoLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.GeoPan = New System.Windows.Forms.Panel()
        Me.GeoLbl = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GeoUsl = New System.Windows.Forms.RadioButton()
        Me.GeoUsd = New System.Windows.Forms.RadioButton()
        Me.GeoSel = New System.Windows.Forms.Button()
        Me.LayBar = New System.Windows.Forms.ToolStrip()
        Me.GeoLay = New System.Windows.Forms.ListBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.FilFlo = New System.Windows.Forms.FlowLayoutPanel()
        Me.GeoFlb = New System.Windows.Forms.Label()
        Me.GeoFpv = New System.Windows.Forms.NumericUpDown()
        Me.GeoEdg = New System.Windows.Forms.CheckBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.ColAdj = New System.Windows.Forms.NumericUpDown()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.LinWid = New System.Windows.Forms.NumericUpDown()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.LayAll = New System.Windows.Forms.ToolStripButton()
        Me.LayNon = New System.Windows.Forms.ToolStripButton()
        Me.GeoFno = New System.Windows.Forms.RadioButton()
        Me.GeoFal = New System.Windows.Forms.RadioButton()
        Me.GeoFda = New System.Windows.Forms.RadioButton()
        Me.TabLea = New System.Windows.Forms.TabPage()
        Me.LeaLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LeaPan = New System.Windows.Forms.Panel()
        Me.LeaLbl = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.LeaBak = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.RngLbl = New System.Windows.Forms.Label()
        Me.LeaOvl = New System.Windows.Forms.DataGridView()
        Me.AddTog = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.OvlNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OvlDes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabHtm = New System.Windows.Forms.TabPage()
        Me.HtmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.HdrLbl = New System.Windows.Forms.Label()
        Me.HdrTxt = New System.Windows.Forms.TextBox()
        Me.HdrBak = New System.Windows.Forms.Panel()
        Me.HdrFor = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.HdrHgt = New System.Windows.Forms.NumericUpDown()
        Me.FtrLbl = New System.Windows.Forms.Label()
        Me.FtrTxt = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.FtrBak = New System.Windows.Forms.Panel()
        Me.FtrFor = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.FtrHgt = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.IndBak = New System.Windows.Forms.Panel()
        Me.IndFor = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.IndWid = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.IndZom = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ZomIni = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.FntNam = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.FntSiz = New System.Windows.Forms.ComboBox()
        Me.TabKml = New System.Windows.Forms.TabPage()
        Me.KmlLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.KmlPan = New System.Windows.Forms.Panel()
        Me.KmlLbl = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.KmlAsc = New System.Windows.Forms.RadioButton()
        Me.KmlZip = New System.Windows.Forms.RadioButton()
        Me.KmlPrp = New System.Windows.Forms.CheckBox()
        Me.KmlNod = New System.Windows.Forms.CheckBox()
        Me.HypFrm = New System.Windows.Forms.GroupBox()
        Me.KmlFrm = New System.Windows.Forms.GroupBox()
        Me.HypLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.KmlEmb = New System.Windows.Forms.RadioButton()
        Me.KmlLnk = New System.Windows.Forms.RadioButton()
        Me.KmlWlb = New System.Windows.Forms.Label()
        Me.KmlWid = New System.Windows.Forms.TextBox()
        Me.KmlHlb = New System.Windows.Forms.Label()
        Me.KmlHgt = New System.Windows.Forms.TextBox()
        Me.KmlGrd = New System.Windows.Forms.DataGridView()
        Me.BlkBar = New System.Windows.Forms.ToolStrip()
        Me.BlkNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ImgFil = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ImgScl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ImgCol = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.KmlOpn = New System.Windows.Forms.ToolStripButton()
        Me.KmlSav = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.KmlBlk = New System.Windows.Forms.ToolStripButton()
        Me.KmlImg = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.KmlBro = New System.Windows.Forms.ToolStripButton()
        Me.KmlTbl = New System.Windows.Forms.ToolStripButton()
        Me.KmlExl = New System.Windows.Forms.ToolStripButton()
        Me.KmlWrd = New System.Windows.Forms.ToolStripButton()
        Me.TabFin = New System.Windows.Forms.TabPage()
        Me.FinLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FinPan = New System.Windows.Forms.Panel()
        Me.FinLbl = New System.Windows.Forms.Label()
        Me.ShoNow = New System.Windows.Forms.CheckBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.ColumnCount = 4
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        '
        'TabCon
        '
        Me.TabCon.Name = "TabCon"
        Me.TabCon.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'HorLin
        '
        Me.HorLin.Name = "HorLin"
        Me.HorLin.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'ShoHlp
        '
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.Text = "Help"
        '
        'PrgBak
        '
        Me.PrgBak.Name = "PrgBak"
        Me.PrgBak.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrgBak.Text = "< Back"
        '
        'PrgFor
        '
        Me.PrgFor.Name = "PrgFor"
        Me.PrgFor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrgFor.Text = "Next >"
        '
        'Cancel
        '
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Text = "Cancel"
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'TabBeg
        '
        Me.TabBeg.Name = "TabBeg"
        Me.TabBeg.Text = "Begin"
        Me.TabBeg.UseVisualStyleBackColor = True
        '
        'BegLyo
        '
        Me.BegLyo.Name = "BegLyo"
        Me.BegLyo.ColumnCount = 3
        Me.BegLyo.RowCount = 10
        Me.BegLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BegLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.BegLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 65.0!))
        Me.BegLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 0.0!))
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
        Me.BegLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        '
        'BegPan
        '
        Me.BegPan.Name = "BegPan"
        Me.BegPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BegPan.BackColor = System.Drawing.SystemColors.Window
        '
        'BegLbl
        '
        Me.BegLbl.Name = "BegLbl"
        Me.BegLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BegLbl.Text = "Publish the drawing as a web map"
        Me.BegLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BegLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label1.AutoSize = True
        Me.Label1.Text = "Output:"
        '
        'OutKml
        '
        Me.OutKml.Name = "OutKml"
        Me.OutKml.AutoSize = True
        Me.OutKml.Text = "Google Earth (KML/KMZ)"
        '
        'OutGmp
        '
        Me.OutGmp.Name = "OutGmp"
        Me.OutGmp.AutoSize = True
        Me.OutGmp.Text = "Google Maps (HTML)"
        '
        'OutLea
        '
        Me.OutLea.Name = "OutLea"
        Me.OutLea.AutoSize = True
        Me.OutLea.Text = "Leaflet (HTML)"
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label2.AutoSize = True
        Me.Label2.Text = "Output File:"
        '
        'FilNam
        '
        Me.FilNam.Name = "FilNam"
        Me.FilNam.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'FilSel
        '
        Me.FilSel.Name = "FilSel"
        Me.FilSel.Text = "..."
        Me.FilSel.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'GmpLb1
        '
        Me.GmpLb1.Name = "GmpLb1"
        Me.GmpLb1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.GmpLb1.AutoSize = True
        Me.GmpLb1.Text = "Google API Key:"
        '
        'GmpKey
        '
        Me.GmpKey.Name = "GmpKey"
        Me.GmpKey.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'GmpBro
        '
        Me.GmpBro.Name = "GmpBro"
        Me.GmpBro.Text = "?"
        Me.GmpBro.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'GmpLb2
        '
        Me.GmpLb2.Name = "GmpLb2"
        Me.GmpLb2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.GmpLb2.AutoSize = True
        Me.GmpLb2.Text = "Map Type:"
        '
        'GmpOpt
        '
        Me.GmpOpt.Name = "GmpOpt"
        Me.GmpOpt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GmpOpt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GmpOpt.Items.AddRange(New Object() {"ROADMAP", "SATELLITE", "HYBRID", "TERRAIN"})
        '
        'ImgPan
        '
        Me.ImgPan.Name = "ImgPan"
        Me.ImgPan.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'TabGeo
        '
        Me.TabGeo.Name = "TabGeo"
        Me.TabGeo.Text = "Geometry"
        Me.TabGeo.UseVisualStyleBackColor = True
        '
        'GeoLyo
        '
        Me.GeoLyo.Name = "GeoLyo"
        Me.GeoLyo.ColumnCount = 3
        Me.GeoLyo.RowCount = 11
        Me.GeoLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeoLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.GeoLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 65.0!))
        Me.GeoLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 140.0!))
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.GeoLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        '
        'GeoPan
        '
        Me.GeoPan.Name = "GeoPan"
        Me.GeoPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeoPan.BackColor = System.Drawing.SystemColors.Window
        '
        'GeoLbl
        '
        Me.GeoLbl.Name = "GeoLbl"
        Me.GeoLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeoLbl.Text = "Choose the objects and how they are drawn"
        Me.GeoLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.GeoLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        '
        'Label4
        '
        Me.Label4.Name = "Label4"
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label4.AutoSize = True
        Me.Label4.Text = "Organize:"
        '
        'GeoUsl
        '
        Me.GeoUsl.Name = "GeoUsl"
        Me.GeoUsl.AutoSize = True
        Me.GeoUsl.Text = "By Layer"
        '
        'GeoUsd
        '
        Me.GeoUsd.Name = "GeoUsd"
        Me.GeoUsd.AutoSize = True
        Me.GeoUsd.Text = "By Selection"
        '
        'GeoSel
        '
        Me.GeoSel.Name = "GeoSel"
        Me.GeoSel.Text = "..."
        Me.GeoSel.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'LayBar
        '
        Me.LayBar.Name = "LayBar"
        Me.LayBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.LayBar.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'GeoLay
        '
        Me.GeoLay.Name = "GeoLay"
        Me.GeoLay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeoLay.IntegralHeight = False
        Me.GeoLay.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'Label5
        '
        Me.Label5.Name = "Label5"
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label5.AutoSize = True
        Me.Label5.Text = "Fill:"
        '
        'FilFlo
        '
        Me.FilFlo.Name = "FilFlo"
        Me.FilFlo.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'GeoFlb
        '
        Me.GeoFlb.Name = "GeoFlb"
        Me.GeoFlb.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.GeoFlb.AutoSize = True
        Me.GeoFlb.Text = "Fill Value (%):"
        '
        'GeoFpv
        '
        Me.GeoFpv.Name = "GeoFpv"
        Me.GeoFpv.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.GeoFpv.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'GeoEdg
        '
        Me.GeoEdg.Name = "GeoEdg"
        Me.GeoEdg.AutoSize = True
        Me.GeoEdg.Text = "Draw Edges"
        '
        'Label29
        '
        Me.Label29.Name = "Label29"
        Me.Label29.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label29.AutoSize = True
        Me.Label29.Text = "Colour Adjust:"
        '
        'ColAdj
        '
        Me.ColAdj.Name = "ColAdj"
        Me.ColAdj.DecimalPlaces = 2
        Me.ColAdj.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.ColAdj.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.ColAdj.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label32
        '
        Me.Label32.Name = "Label32"
        Me.Label32.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label32.AutoSize = True
        Me.Label32.Text = "x"
        '
        'Label31
        '
        Me.Label31.Name = "Label31"
        Me.Label31.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label31.AutoSize = True
        Me.Label31.Text = "Line Width:"
        '
        'LinWid
        '
        Me.LinWid.Name = "LinWid"
        Me.LinWid.DecimalPlaces = 1
        Me.LinWid.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.LinWid.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.LinWid.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label33
        '
        Me.Label33.Name = "Label33"
        Me.Label33.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label33.AutoSize = True
        Me.Label33.Text = "px"
        '
        'LayAll
        '
        Me.LayAll.Name = "LayAll"
        Me.LayAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.LayAll.Text = "All"
        Me.LayAll.ToolTipText = "Select All Layers"
        '
        'LayNon
        '
        Me.LayNon.Name = "LayNon"
        Me.LayNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.LayNon.Text = "None"
        Me.LayNon.ToolTipText = "Clear All Layers"
        '
        'GeoFno
        '
        Me.GeoFno.Name = "GeoFno"
        Me.GeoFno.AutoSize = True
        Me.GeoFno.Text = "None"
        '
        'GeoFal
        '
        Me.GeoFal.Name = "GeoFal"
        Me.GeoFal.AutoSize = True
        Me.GeoFal.Text = "All"
        '
        'GeoFda
        '
        Me.GeoFda.Name = "GeoFda"
        Me.GeoFda.AutoSize = True
        Me.GeoFda.Text = "By Data"
        '
        'TabLea
        '
        Me.TabLea.Name = "TabLea"
        Me.TabLea.Text = "Leaflet"
        Me.TabLea.UseVisualStyleBackColor = True
        '
        'LeaLyo
        '
        Me.LeaLyo.Name = "LeaLyo"
        Me.LeaLyo.ColumnCount = 3
        Me.LeaLyo.RowCount = 5
        Me.LeaLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LeaLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.LeaLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 65.0!))
        Me.LeaLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.LeaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.LeaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.LeaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.LeaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 220.0!))
        Me.LeaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        '
        'LeaPan
        '
        Me.LeaPan.Name = "LeaPan"
        Me.LeaPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LeaPan.BackColor = System.Drawing.SystemColors.Window
        '
        'LeaLbl
        '
        Me.LeaLbl.Name = "LeaLbl"
        Me.LeaLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LeaLbl.Text = "Base map and overlays"
        Me.LeaLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LeaLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        '
        'Label16
        '
        Me.Label16.Name = "Label16"
        Me.Label16.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label16.AutoSize = True
        Me.Label16.Text = "Base Map:"
        '
        'LeaBak
        '
        Me.LeaBak.Name = "LeaBak"
        Me.LeaBak.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LeaBak.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'Label17
        '
        Me.Label17.Name = "Label17"
        Me.Label17.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label17.AutoSize = True
        Me.Label17.Text = "Zoom Range:"
        '
        'RngLbl
        '
        Me.RngLbl.Name = "RngLbl"
        Me.RngLbl.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RngLbl.AutoSize = True
        Me.RngLbl.Text = "1-19"
        '
        'LeaOvl
        '
        Me.LeaOvl.Name = "LeaOvl"
        Me.LeaOvl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LeaOvl.AllowUserToAddRows = False
        Me.LeaOvl.AllowUserToDeleteRows = False
        Me.LeaOvl.RowHeadersVisible = False
        Me.LeaOvl.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        '
        'AddTog
        '
        Me.AddTog.Name = "AddTog"
        Me.AddTog.HeaderText = "*"
        Me.AddTog.FillWeight = 10
        '
        'OvlNam
        '
        Me.OvlNam.Name = "OvlNam"
        Me.OvlNam.HeaderText = "Overlay"
        Me.OvlNam.ReadOnly = True
        Me.OvlNam.FillWeight = 40
        '
        'OvlDes
        '
        Me.OvlDes.Name = "OvlDes"
        Me.OvlDes.HeaderText = "Description"
        Me.OvlDes.ReadOnly = True
        Me.OvlDes.FillWeight = 50
        '
        'TabHtm
        '
        Me.TabHtm.Name = "TabHtm"
        Me.TabHtm.Text = "Page"
        Me.TabHtm.UseVisualStyleBackColor = True
        '
        'HtmLyo
        '
        Me.HtmLyo.Name = "HtmLyo"
        Me.HtmLyo.ColumnCount = 3
        Me.HtmLyo.RowCount = 14
        Me.HtmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HtmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.HtmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 65.0!))
        Me.HtmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.HtmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        '
        'Panel1
        '
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        '
        'Label9
        '
        Me.Label9.Name = "Label9"
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label9.Text = "Page header, footer and index"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        '
        'HdrLbl
        '
        Me.HdrLbl.Name = "HdrLbl"
        Me.HdrLbl.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.HdrLbl.AutoSize = True
        Me.HdrLbl.Text = "Header Text:"
        '
        'HdrTxt
        '
        Me.HdrTxt.Name = "HdrTxt"
        Me.HdrTxt.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'HdrBak
        '
        Me.HdrBak.Name = "HdrBak"
        Me.HdrBak.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HdrBak.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HdrBak.BackColor = System.Drawing.Color.Navy
        '
        'HdrFor
        '
        Me.HdrFor.Name = "HdrFor"
        Me.HdrFor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HdrFor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HdrFor.BackColor = System.Drawing.Color.White
        '
        'Label6
        '
        Me.Label6.Name = "Label6"
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label6.AutoSize = True
        Me.Label6.Text = "Header Height:"
        '
        'HdrHgt
        '
        Me.HdrHgt.Name = "HdrHgt"
        Me.HdrHgt.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        '
        'FtrLbl
        '
        Me.FtrLbl.Name = "FtrLbl"
        Me.FtrLbl.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.FtrLbl.AutoSize = True
        Me.FtrLbl.Text = "Footer Text:"
        '
        'FtrTxt
        '
        Me.FtrTxt.Name = "FtrTxt"
        Me.FtrTxt.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'Label7
        '
        Me.Label7.Name = "Label7"
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label7.AutoSize = True
        Me.Label7.Text = "Footer Colours:"
        '
        'FtrBak
        '
        Me.FtrBak.Name = "FtrBak"
        Me.FtrBak.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FtrBak.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FtrBak.BackColor = System.Drawing.Color.Navy
        '
        'FtrFor
        '
        Me.FtrFor.Name = "FtrFor"
        Me.FtrFor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FtrFor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FtrFor.BackColor = System.Drawing.Color.White
        '
        'Label8
        '
        Me.Label8.Name = "Label8"
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label8.AutoSize = True
        Me.Label8.Text = "Footer Height:"
        '
        'FtrHgt
        '
        Me.FtrHgt.Name = "FtrHgt"
        Me.FtrHgt.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.Name = "Label10"
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label10.AutoSize = True
        Me.Label10.Text = "Index Colours:"
        '
        'IndBak
        '
        Me.IndBak.Name = "IndBak"
        Me.IndBak.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.IndBak.Dock = System.Windows.Forms.DockStyle.Fill
        Me.IndBak.BackColor = System.Drawing.Color.Navy
        '
        'IndFor
        '
        Me.IndFor.Name = "IndFor"
        Me.IndFor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.IndFor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.IndFor.BackColor = System.Drawing.Color.White
        '
        'Label12
        '
        Me.Label12.Name = "Label12"
        Me.Label12.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label12.AutoSize = True
        Me.Label12.Text = "Index Width (%):"
        '
        'IndWid
        '
        Me.IndWid.Name = "IndWid"
        Me.IndWid.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label11
        '
        Me.Label11.Name = "Label11"
        Me.Label11.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label11.AutoSize = True
        Me.Label11.Text = "Index Zoom:"
        '
        'IndZom
        '
        Me.IndZom.Name = "IndZom"
        Me.IndZom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.IndZom.Items.AddRange(New Object() {"10", "11", "12", "13", "14", "15", "16", "17", "18", "19"})
        '
        'Label13
        '
        Me.Label13.Name = "Label13"
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label13.AutoSize = True
        Me.Label13.Text = "Initial Zoom:"
        '
        'ZomIni
        '
        Me.ZomIni.Name = "ZomIni"
        Me.ZomIni.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ZomIni.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19"})
        '
        'Label14
        '
        Me.Label14.Name = "Label14"
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label14.AutoSize = True
        Me.Label14.Text = "Font:"
        '
        'FntNam
        '
        Me.FntNam.Name = "FntNam"
        Me.FntNam.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'Label15
        '
        Me.Label15.Name = "Label15"
        Me.Label15.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label15.AutoSize = True
        Me.Label15.Text = "Font Size:"
        '
        'FntSiz
        '
        Me.FntSiz.Name = "FntSiz"
        Me.FntSiz.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FntSiz.Items.AddRange(New Object() {"8pt", "9pt", "10pt", "11pt", "12pt", "14pt", "16pt"})
        '
        'TabKml
        '
        Me.TabKml.Name = "TabKml"
        Me.TabKml.Text = "Symbols"
        Me.TabKml.UseVisualStyleBackColor = True
        '
        'KmlLyo
        '
        Me.KmlLyo.Name = "KmlLyo"
        Me.KmlLyo.ColumnCount = 3
        Me.KmlLyo.RowCount = 8
        Me.KmlLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KmlLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.KmlLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 65.0!))
        Me.KmlLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.KmlLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.KmlLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.KmlLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.KmlLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.KmlLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.KmlLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.KmlLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 180.0!))
        Me.KmlLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        '
        'KmlPan
        '
        Me.KmlPan.Name = "KmlPan"
        Me.KmlPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KmlPan.BackColor = System.Drawing.SystemColors.Window
        '
        'KmlLbl
        '
        Me.KmlLbl.Name = "KmlLbl"
        Me.KmlLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KmlLbl.Text = "Block symbols, images and balloons"
        Me.KmlLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.KmlLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        '
        'Label20
        '
        Me.Label20.Name = "Label20"
        Me.Label20.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label20.AutoSize = True
        Me.Label20.Text = "KML File:"
        '
        'KmlAsc
        '
        Me.KmlAsc.Name = "KmlAsc"
        Me.KmlAsc.AutoSize = True
        Me.KmlAsc.Text = "KML (text)"
        '
        'KmlZip
        '
        Me.KmlZip.Name = "KmlZip"
        Me.KmlZip.AutoSize = True
        Me.KmlZip.Text = "KMZ (zipped)"
        '
        'KmlPrp
        '
        Me.KmlPrp.Name = "KmlPrp"
        Me.KmlPrp.AutoSize = True
        Me.KmlPrp.Text = "Object Properties In Balloons"
        '
        'KmlNod
        '
        Me.KmlNod.Name = "KmlNod"
        Me.KmlNod.AutoSize = True
        Me.KmlNod.Text = "Polyline Vertices As Points"
        '
        'HypFrm
        '
        Me.HypFrm.Name = "HypFrm"
        Me.HypFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HypFrm.Text = "Images"
        '
        'KmlFrm
        '
        Me.KmlFrm.Name = "KmlFrm"
        Me.KmlFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KmlFrm.Text = "Blocks"
        '
        'HypLyo
        '
        Me.HypLyo.Name = "HypLyo"
        Me.HypLyo.ColumnCount = 4
        Me.HypLyo.RowCount = 2
        Me.HypLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HypLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.HypLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.HypLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.HypLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        '
        'KmlEmb
        '
        Me.KmlEmb.Name = "KmlEmb"
        Me.KmlEmb.AutoSize = True
        Me.KmlEmb.Text = "Embed"
        '
        'KmlLnk
        '
        Me.KmlLnk.Name = "KmlLnk"
        Me.KmlLnk.AutoSize = True
        Me.KmlLnk.Text = "Link"
        '
        'KmlWlb
        '
        Me.KmlWlb.Name = "KmlWlb"
        Me.KmlWlb.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.KmlWlb.AutoSize = True
        Me.KmlWlb.Text = "Width:"
        '
        'KmlWid
        '
        Me.KmlWid.Name = "KmlWid"
        Me.KmlWid.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'KmlHlb
        '
        Me.KmlHlb.Name = "KmlHlb"
        Me.KmlHlb.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.KmlHlb.AutoSize = True
        Me.KmlHlb.Text = "Height:"
        '
        'KmlHgt
        '
        Me.KmlHgt.Name = "KmlHgt"
        Me.KmlHgt.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'KmlGrd
        '
        Me.KmlGrd.Name = "KmlGrd"
        Me.KmlGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KmlGrd.AllowUserToAddRows = False
        Me.KmlGrd.RowHeadersVisible = False
        Me.KmlGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        '
        'BlkBar
        '
        Me.BlkBar.Name = "BlkBar"
        Me.BlkBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        '
        'BlkNam
        '
        Me.BlkNam.Name = "BlkNam"
        Me.BlkNam.HeaderText = "Block"
        '
        'ImgFil
        '
        Me.ImgFil.Name = "ImgFil"
        Me.ImgFil.HeaderText = "Image"
        '
        'ImgScl
        '
        Me.ImgScl.Name = "ImgScl"
        Me.ImgScl.HeaderText = "Scale"
        '
        'ImgCol
        '
        Me.ImgCol.Name = "ImgCol"
        Me.ImgCol.HeaderText = "Colour"
        '
        'KmlOpn
        '
        Me.KmlOpn.Name = "KmlOpn"
        Me.KmlOpn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.KmlOpn.Text = "Open"
        Me.KmlOpn.ToolTipText = "Open Settings"
        '
        'KmlSav
        '
        Me.KmlSav.Name = "KmlSav"
        Me.KmlSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.KmlSav.Text = "Save"
        Me.KmlSav.ToolTipText = "Save Settings"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        '
        'KmlBlk
        '
        Me.KmlBlk.Name = "KmlBlk"
        Me.KmlBlk.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.KmlBlk.Text = "Blocks"
        Me.KmlBlk.ToolTipText = "Add Drawing Blocks"
        '
        'KmlImg
        '
        Me.KmlImg.Name = "KmlImg"
        Me.KmlImg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.KmlImg.Text = "Image"
        Me.KmlImg.ToolTipText = "Select Image"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        '
        'KmlBro
        '
        Me.KmlBro.Name = "KmlBro"
        Me.KmlBro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.KmlBro.Text = "Print"
        Me.KmlBro.ToolTipText = "Display In Browser"
        '
        'KmlTbl
        '
        Me.KmlTbl.Name = "KmlTbl"
        Me.KmlTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.KmlTbl.Text = "Table"
        Me.KmlTbl.ToolTipText = "Place As Table"
        '
        'KmlExl
        '
        Me.KmlExl.Name = "KmlExl"
        Me.KmlExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.KmlExl.Text = "Excel"
        Me.KmlExl.ToolTipText = "Export To Excel"
        '
        'KmlWrd
        '
        Me.KmlWrd.Name = "KmlWrd"
        Me.KmlWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.KmlWrd.Text = "Word"
        Me.KmlWrd.ToolTipText = "Export To Word"
        '
        'TabFin
        '
        Me.TabFin.Name = "TabFin"
        Me.TabFin.Text = "Finish"
        Me.TabFin.UseVisualStyleBackColor = True
        '
        'FinLyo
        '
        Me.FinLyo.Name = "FinLyo"
        Me.FinLyo.ColumnCount = 3
        Me.FinLyo.RowCount = 7
        Me.FinLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FinLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.FinLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 65.0!))
        Me.FinLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.FinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.FinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.FinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 4.0!))
        Me.FinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 4.0!))
        Me.FinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 4.0!))
        Me.FinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 4.0!))
        Me.FinLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        '
        'FinPan
        '
        Me.FinPan.Name = "FinPan"
        Me.FinPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FinPan.BackColor = System.Drawing.SystemColors.Window
        '
        'FinLbl
        '
        Me.FinLbl.Name = "FinLbl"
        Me.FinLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FinLbl.Text = "Ready to publish: press Finish"
        Me.FinLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FinLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        '
        'ShoNow
        '
        Me.ShoNow.Name = "ShoNow"
        Me.ShoNow.AutoSize = True
        Me.ShoNow.Text = "Show The Result When Done"
        '
        'Label21
        '
        Me.Label21.Name = "Label21"
        Me.Label21.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label21.AutoSize = True
        Me.Label21.Text = ""
        '
        'Label22
        '
        Me.Label22.Name = "Label22"
        Me.Label22.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label22.AutoSize = True
        Me.Label22.Text = ""
        '
        'Label23
        '
        Me.Label23.Name = "Label23"
        Me.Label23.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label23.AutoSize = True
        Me.Label23.Text = ""
        '
        'Label26
        '
        Me.Label26.Name = "Label26"
        Me.Label26.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label26.AutoSize = True
        Me.Label26.Text = ""
        '
        'Label27
        '
        Me.Label27.Name = "Label27"
        Me.Label27.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label27.AutoSize = True
        Me.Label27.Text = ""
        '
        'Label28
        '
        Me.Label28.Name = "Label28"
        Me.Label28.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label28.AutoSize = True
        Me.Label28.Text = ""
        '
        'Label34
        '
        Me.Label34.Name = "Label34"
        Me.Label34.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label34.AutoSize = True
        Me.Label34.Text = ""
        Me.Controls.Add(Me.FrmLyo)
        Me.FrmLyo.Controls.Add(Me.TabCon, 0, 0)
        Me.FrmLyo.Controls.Add(Me.HorLin, 0, 1)
        Me.FrmLyo.Controls.Add(Me.ShoHlp, 0, 2)
        Me.FrmLyo.Controls.Add(Me.PrgBak, 1, 2)
        Me.FrmLyo.Controls.Add(Me.PrgFor, 2, 2)
        Me.FrmLyo.Controls.Add(Me.Cancel, 3, 2)
        Me.TabCon.TabPages.Add(Me.TabBeg)
        Me.TabBeg.Controls.Add(Me.BegLyo)
        Me.BegLyo.Controls.Add(Me.BegPan, 0, 0)
        Me.BegPan.Controls.Add(Me.BegLbl)
        Me.BegLyo.Controls.Add(Me.Label1, 0, 1)
        Me.BegLyo.Controls.Add(Me.OutKml, 1, 1)
        Me.BegLyo.Controls.Add(Me.OutGmp, 0, 3)
        Me.BegLyo.Controls.Add(Me.OutLea, 0, 4)
        Me.BegLyo.Controls.Add(Me.Label2, 0, 5)
        Me.BegLyo.Controls.Add(Me.FilNam, 1, 5)
        Me.BegLyo.Controls.Add(Me.FilSel, 2, 5)
        Me.BegLyo.Controls.Add(Me.GmpLb1, 0, 6)
        Me.BegLyo.Controls.Add(Me.GmpKey, 1, 6)
        Me.BegLyo.Controls.Add(Me.GmpBro, 2, 6)
        Me.BegLyo.Controls.Add(Me.GmpLb2, 0, 7)
        Me.BegLyo.Controls.Add(Me.GmpOpt, 1, 7)
        Me.BegLyo.Controls.Add(Me.ImgPan, 0, 8)
        Me.TabCon.TabPages.Add(Me.TabGeo)
        Me.TabGeo.Controls.Add(Me.GeoLyo)
        Me.GeoLyo.Controls.Add(Me.GeoPan, 0, 0)
        Me.GeoPan.Controls.Add(Me.GeoLbl)
        Me.GeoLyo.Controls.Add(Me.Label4, 0, 1)
        Me.GeoLyo.Controls.Add(Me.GeoUsl, 1, 1)
        Me.GeoLyo.Controls.Add(Me.GeoUsd, 0, 2)
        Me.GeoLyo.Controls.Add(Me.GeoSel, 2, 2)
        Me.GeoLyo.Controls.Add(Me.LayBar, 0, 3)
        Me.GeoLyo.Controls.Add(Me.GeoLay, 0, 4)
        Me.GeoLyo.Controls.Add(Me.Label5, 0, 5)
        Me.GeoLyo.Controls.Add(Me.FilFlo, 1, 5)
        Me.GeoLyo.Controls.Add(Me.GeoFlb, 0, 6)
        Me.GeoLyo.Controls.Add(Me.GeoFpv, 1, 6)
        Me.GeoLyo.Controls.Add(Me.GeoEdg, 0, 7)
        Me.GeoLyo.Controls.Add(Me.Label29, 0, 8)
        Me.GeoLyo.Controls.Add(Me.ColAdj, 1, 8)
        Me.GeoLyo.Controls.Add(Me.Label32, 2, 8)
        Me.GeoLyo.Controls.Add(Me.Label31, 0, 9)
        Me.GeoLyo.Controls.Add(Me.LinWid, 1, 9)
        Me.GeoLyo.Controls.Add(Me.Label33, 2, 9)
        Me.LayBar.Items.Add(Me.LayAll)
        Me.LayBar.Items.Add(Me.LayNon)
        Me.FilFlo.Controls.Add(Me.GeoFno)
        Me.FilFlo.Controls.Add(Me.GeoFal)
        Me.FilFlo.Controls.Add(Me.GeoFda)
        Me.TabCon.TabPages.Add(Me.TabLea)
        Me.TabLea.Controls.Add(Me.LeaLyo)
        Me.LeaLyo.Controls.Add(Me.LeaPan, 0, 0)
        Me.LeaPan.Controls.Add(Me.LeaLbl)
        Me.LeaLyo.Controls.Add(Me.Label16, 0, 1)
        Me.LeaLyo.Controls.Add(Me.LeaBak, 1, 1)
        Me.LeaLyo.Controls.Add(Me.Label17, 0, 2)
        Me.LeaLyo.Controls.Add(Me.RngLbl, 1, 2)
        Me.LeaLyo.Controls.Add(Me.LeaOvl, 0, 3)
        Me.LeaOvl.Columns.Add(Me.AddTog)
        Me.LeaOvl.Columns.Add(Me.OvlNam)
        Me.LeaOvl.Columns.Add(Me.OvlDes)
        Me.TabCon.TabPages.Add(Me.TabHtm)
        Me.TabHtm.Controls.Add(Me.HtmLyo)
        Me.HtmLyo.Controls.Add(Me.Panel1, 0, 0)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.HtmLyo.Controls.Add(Me.HdrLbl, 0, 1)
        Me.HtmLyo.Controls.Add(Me.HdrTxt, 1, 1)
        Me.HtmLyo.Controls.Add(Me.HdrBak, 1, 2)
        Me.HtmLyo.Controls.Add(Me.HdrFor, 2, 2)
        Me.HtmLyo.Controls.Add(Me.Label6, 0, 3)
        Me.HtmLyo.Controls.Add(Me.HdrHgt, 1, 3)
        Me.HtmLyo.Controls.Add(Me.FtrLbl, 0, 4)
        Me.HtmLyo.Controls.Add(Me.FtrTxt, 1, 4)
        Me.HtmLyo.Controls.Add(Me.Label7, 0, 5)
        Me.HtmLyo.Controls.Add(Me.FtrBak, 1, 5)
        Me.HtmLyo.Controls.Add(Me.FtrFor, 2, 5)
        Me.HtmLyo.Controls.Add(Me.Label8, 0, 6)
        Me.HtmLyo.Controls.Add(Me.FtrHgt, 1, 6)
        Me.HtmLyo.Controls.Add(Me.Label10, 0, 7)
        Me.HtmLyo.Controls.Add(Me.IndBak, 1, 7)
        Me.HtmLyo.Controls.Add(Me.IndFor, 2, 7)
        Me.HtmLyo.Controls.Add(Me.Label12, 0, 8)
        Me.HtmLyo.Controls.Add(Me.IndWid, 1, 8)
        Me.HtmLyo.Controls.Add(Me.Label11, 0, 9)
        Me.HtmLyo.Controls.Add(Me.IndZom, 1, 9)
        Me.HtmLyo.Controls.Add(Me.Label13, 0, 10)
        Me.HtmLyo.Controls.Add(Me.ZomIni, 1, 10)
        Me.HtmLyo.Controls.Add(Me.Label14, 0, 11)
        Me.HtmLyo.Controls.Add(Me.FntNam, 1, 11)
        Me.HtmLyo.Controls.Add(Me.Label15, 0, 12)
        Me.HtmLyo.Controls.Add(Me.FntSiz, 1, 12)
        Me.TabCon.TabPages.Add(Me.TabKml)
        Me.TabKml.Controls.Add(Me.KmlLyo)
        Me.KmlLyo.Controls.Add(Me.KmlPan, 0, 0)
        Me.KmlPan.Controls.Add(Me.KmlLbl)
        Me.KmlLyo.Controls.Add(Me.Label20, 0, 1)
        Me.KmlLyo.Controls.Add(Me.KmlAsc, 1, 1)
        Me.KmlLyo.Controls.Add(Me.KmlZip, 0, 2)
        Me.KmlLyo.Controls.Add(Me.KmlPrp, 0, 3)
        Me.KmlLyo.Controls.Add(Me.KmlNod, 0, 4)
        Me.KmlLyo.Controls.Add(Me.HypFrm, 0, 5)
        Me.KmlLyo.Controls.Add(Me.KmlFrm, 0, 6)
        Me.HypFrm.Controls.Add(Me.HypLyo)
        Me.HypLyo.Controls.Add(Me.KmlEmb, 0, 0)
        Me.HypLyo.Controls.Add(Me.KmlLnk, 1, 0)
        Me.HypLyo.Controls.Add(Me.KmlWlb, 0, 1)
        Me.HypLyo.Controls.Add(Me.KmlWid, 1, 1)
        Me.HypLyo.Controls.Add(Me.KmlHlb, 2, 1)
        Me.HypLyo.Controls.Add(Me.KmlHgt, 3, 1)
        Me.KmlFrm.Controls.Add(Me.KmlGrd)
        Me.KmlFrm.Controls.Add(Me.BlkBar)
        Me.KmlGrd.Columns.Add(Me.BlkNam)
        Me.KmlGrd.Columns.Add(Me.ImgFil)
        Me.KmlGrd.Columns.Add(Me.ImgScl)
        Me.KmlGrd.Columns.Add(Me.ImgCol)
        Me.BlkBar.Items.Add(Me.KmlOpn)
        Me.BlkBar.Items.Add(Me.KmlSav)
        Me.BlkBar.Items.Add(Me.SepOne)
        Me.BlkBar.Items.Add(Me.KmlBlk)
        Me.BlkBar.Items.Add(Me.KmlImg)
        Me.BlkBar.Items.Add(Me.SepTwo)
        Me.BlkBar.Items.Add(Me.KmlBro)
        Me.BlkBar.Items.Add(Me.KmlTbl)
        Me.BlkBar.Items.Add(Me.KmlExl)
        Me.BlkBar.Items.Add(Me.KmlWrd)
        Me.TabCon.TabPages.Add(Me.TabFin)
        Me.TabFin.Controls.Add(Me.FinLyo)
        Me.FinLyo.Controls.Add(Me.FinPan, 0, 0)
        Me.FinPan.Controls.Add(Me.FinLbl)
        Me.FinLyo.Controls.Add(Me.ShoNow, 0, 1)
        Me.FinLyo.Controls.Add(Me.Label21, 0, 2)
        Me.FinLyo.Controls.Add(Me.Label22, 1, 2)
        Me.FinLyo.Controls.Add(Me.Label23, 0, 3)
        Me.FinLyo.Controls.Add(Me.Label26, 1, 3)
        Me.FinLyo.Controls.Add(Me.Label27, 0, 4)
        Me.FinLyo.Controls.Add(Me.Label28, 1, 4)
        Me.FinLyo.Controls.Add(Me.Label34, 0, 5)
        '
        'MapPublish
        '
        Me.FrmLyo.SetColumnSpan(Me.TabCon, 4)
        Me.FrmLyo.SetColumnSpan(Me.HorLin, 4)
        Me.BegLyo.SetColumnSpan(Me.BegPan, 3)
        Me.BegLyo.SetColumnSpan(Me.OutGmp, 3)
        Me.BegLyo.SetColumnSpan(Me.OutLea, 3)
        Me.BegLyo.SetColumnSpan(Me.ImgPan, 3)
        Me.GeoLyo.SetColumnSpan(Me.GeoPan, 3)
        Me.GeoLyo.SetColumnSpan(Me.GeoUsd, 2)
        Me.GeoLyo.SetColumnSpan(Me.LayBar, 3)
        Me.GeoLyo.SetColumnSpan(Me.GeoLay, 3)
        Me.GeoLyo.SetColumnSpan(Me.GeoEdg, 3)
        Me.LeaLyo.SetColumnSpan(Me.LeaPan, 3)
        Me.LeaLyo.SetColumnSpan(Me.LeaOvl, 3)
        Me.HtmLyo.SetColumnSpan(Me.Panel1, 3)
        Me.KmlLyo.SetColumnSpan(Me.KmlPan, 3)
        Me.KmlLyo.SetColumnSpan(Me.KmlZip, 3)
        Me.KmlLyo.SetColumnSpan(Me.KmlPrp, 3)
        Me.KmlLyo.SetColumnSpan(Me.KmlNod, 3)
        Me.KmlLyo.SetColumnSpan(Me.HypFrm, 3)
        Me.KmlLyo.SetColumnSpan(Me.KmlFrm, 3)
        Me.FinLyo.SetColumnSpan(Me.FinPan, 3)
        Me.FinLyo.SetColumnSpan(Me.ShoNow, 3)
        Me.AcceptButton = Me.PrgFor
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(480, 600)
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Map Publisher"
        Me.Name = "MapPublish"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
