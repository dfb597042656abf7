Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PntEditSpread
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
        components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As DataGridViewCellStyle = New DataGridViewCellStyle()
        WrkGrd = New DataGridView()
        ConMnu = New ContextMenuStrip(components)
        SelFly = New ToolStripMenuItem()
        SelDup = New ToolStripMenuItem()
        SelRng = New ToolStripMenuItem()
        EdtBar = New ToolStrip()
        ActLbl = New ToolStripLabel()
        ActLst = New ToolStripComboBox()
        LabOne = New ToolStripLabel()
        ValOne = New ToolStripTextBox()
        LabTwo = New ToolStripLabel()
        ValTwo = New ToolStripTextBox()
        CmdBeg = New ToolStripButton()
        HorOne = New ToolStripSeparator()
        TbrSav = New ToolStripButton()
        TbrBro = New ToolStripButton()
        HorTwo = New ToolStripSeparator()
        TbrTbl = New ToolStripButton()
        TbrExl = New ToolStripButton()
        TbrWrd = New ToolStripButton()
        HorThr = New ToolStripSeparator()
        Accept = New ToolStripButton()
        ComBar = New ToolStrip()
        Cancel = New ToolStripButton()
        SelAll = New ToolStripButton()
        SelNon = New ToolStripButton()
        TbrDel = New ToolStripButton()
        TbrCpy = New ToolStripButton()
        ToolStripSeparator1 = New ToolStripSeparator()
        HorFou = New ToolStripSeparator()
        ShoHlp = New ToolStripButton()
        StaStr = New StatusStrip()
        WrkPan = New Panel()
        FrmLyo = New TableLayoutPanel()
        TooTip = New ToolTip(components)
        ConMnu.SuspendLayout()
        EdtBar.SuspendLayout()
        ComBar.SuspendLayout()
        WrkPan.SuspendLayout()
        FrmLyo.SuspendLayout()
        SuspendLayout()
        ' 
        ' WrkGrd
        ' 
        WrkGrd.AllowUserToAddRows = False
        WrkGrd.AllowUserToResizeRows = False
        WrkGrd.BorderStyle = BorderStyle.None
        DataGridViewCellStyle1.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = SystemColors.Control
        DataGridViewCellStyle1.SelectionBackColor = SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = DataGridViewTriState.[True]
        WrkGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        WrkGrd.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        WrkGrd.ContextMenuStrip = ConMnu
        WrkGrd.Dock = DockStyle.Fill
        WrkGrd.Location = New Point(0, 0)
        WrkGrd.Name = "WrkGrd"
        WrkGrd.RowHeadersWidth = 26
        WrkGrd.RowTemplate.Height = 18
        WrkGrd.Size = New Size(589, 383)
        ' 
        ' ConMnu
        ' 
        ConMnu.Items.AddRange(New ToolStripItem() {SelFly})
        ConMnu.Name = "ConMnu"
        ConMnu.Size = New Size(106, 26)
        ' 
        ' SelFly
        ' 
        SelFly.DropDownItems.AddRange(New ToolStripItem() {SelDup, SelRng})
        SelFly.Name = "SelFly"
        SelFly.Size = New Size(105, 22)
        SelFly.Text = "Select"
        ' 
        ' SelDup
        ' 
        SelDup.Name = "SelDup"
        SelDup.Size = New Size(173, 22)
        SelDup.Text = "Duplicate Location"
        ' 
        ' SelRng
        ' 
        SelRng.Name = "SelRng"
        SelRng.Size = New Size(173, 22)
        SelRng.Text = "Number Range"
        ' 
        ' EdtBar
        ' 
        EdtBar.Dock = DockStyle.Fill
        EdtBar.GripStyle = ToolStripGripStyle.Hidden
        EdtBar.Items.AddRange(New ToolStripItem() {ActLbl, ActLst, LabOne, ValOne, LabTwo, ValTwo, CmdBeg})
        EdtBar.Location = New Point(23, 0)
        EdtBar.Name = "EdtBar"
        EdtBar.RenderMode = ToolStripRenderMode.System
        EdtBar.Size = New Size(599, 25)
        ' 
        ' ActLbl
        ' 
        ActLbl.Name = "ActLbl"
        ActLbl.Size = New Size(45, 22)
        ActLbl.Text = "Action:"
        ' 
        ' ActLst
        ' 
        ActLst.AutoSize = False
        ActLst.DropDownStyle = ComboBoxStyle.DropDownList
        ActLst.Items.AddRange(New Object() {"Add to Point", "Add to Northing", "Add to Easting", "Add to Elevation", "Scale Northing", "Scale Easting", "Scale Elevation", "-----------------", "Delete Selected", "-----------------", "Desc Upper Case", "Desc Lower Case", "Desc Sentence Case", "Desc Title Case", "Desc Replace", "Desc Remove", "Desc Set String", "Desc Prefix/Suffix", "-----------------", "Invert Elevations", "Swap North/East", "-----------------", "Point Prefix/Suffix", "-----------------", "Select Number Range", "Clear Number Range"})
        ActLst.Name = "ActLst"
        ActLst.Size = New Size(150, 23)
        ' 
        ' LabOne
        ' 
        LabOne.Name = "LabOne"
        LabOne.Size = New Size(38, 22)
        LabOne.Text = "Value:"
        ' 
        ' ValOne
        ' 
        ValOne.Name = "ValOne"
        ValOne.Size = New Size(72, 25)
        ' 
        ' LabTwo
        ' 
        LabTwo.Name = "LabTwo"
        LabTwo.Size = New Size(38, 22)
        LabTwo.Text = "Value:"
        ' 
        ' ValTwo
        ' 
        ValTwo.Name = "ValTwo"
        ValTwo.Size = New Size(72, 25)
        ' 
        ' CmdBeg
        ' 
        CmdBeg.DisplayStyle = ToolStripItemDisplayStyle.Image
        CmdBeg.Image = My.Resources.Resources.APPLY_DK
        CmdBeg.ImageTransparentColor = Color.Transparent
        CmdBeg.Name = "CmdBeg"
        CmdBeg.Size = New Size(23, 22)
        CmdBeg.Tag = "APPLY"
        CmdBeg.Text = "Process Command"
        ' 
        ' HorOne
        ' 
        HorOne.Name = "HorOne"
        HorOne.Size = New Size(22, 6)
        ' 
        ' TbrSav
        ' 
        TbrSav.DisplayStyle = ToolStripItemDisplayStyle.Image
        TbrSav.Image = My.Resources.Resources.SAVE_DK
        TbrSav.ImageTransparentColor = Color.Transparent
        TbrSav.Name = "TbrSav"
        TbrSav.Size = New Size(22, 20)
        TbrSav.Tag = "SAVE"
        TbrSav.Text = "Save to Point File"
        ' 
        ' TbrBro
        ' 
        TbrBro.DisplayStyle = ToolStripItemDisplayStyle.Image
        TbrBro.Image = My.Resources.Resources.PRINT_DK
        TbrBro.ImageTransparentColor = Color.Transparent
        TbrBro.Name = "TbrBro"
        TbrBro.Size = New Size(22, 20)
        TbrBro.Tag = "PRINT"
        TbrBro.Text = "Display in Browser"
        ' 
        ' HorTwo
        ' 
        HorTwo.Name = "HorTwo"
        HorTwo.Size = New Size(22, 6)
        ' 
        ' TbrTbl
        ' 
        TbrTbl.DisplayStyle = ToolStripItemDisplayStyle.Image
        TbrTbl.Image = My.Resources.Resources.CAD_DK
        TbrTbl.ImageTransparentColor = Color.Transparent
        TbrTbl.Name = "TbrTbl"
        TbrTbl.Size = New Size(22, 20)
        TbrTbl.Tag = "CAD"
        TbrTbl.Text = "Send to CAD"
        ' 
        ' TbrExl
        ' 
        TbrExl.DisplayStyle = ToolStripItemDisplayStyle.Image
        TbrExl.Image = My.Resources.Resources.EXCEL_DK
        TbrExl.ImageTransparentColor = Color.Transparent
        TbrExl.Name = "TbrExl"
        TbrExl.Size = New Size(22, 20)
        TbrExl.Tag = "EXCEL"
        TbrExl.Text = "Send to Excel"
        ' 
        ' TbrWrd
        ' 
        TbrWrd.DisplayStyle = ToolStripItemDisplayStyle.Image
        TbrWrd.Image = My.Resources.Resources.WORD_DK
        TbrWrd.ImageTransparentColor = Color.Transparent
        TbrWrd.Name = "TbrWrd"
        TbrWrd.Size = New Size(22, 20)
        TbrWrd.Tag = "WORD"
        TbrWrd.Text = "Send to Word"
        ' 
        ' HorThr
        ' 
        HorThr.Name = "HorThr"
        HorThr.Size = New Size(22, 6)
        ' 
        ' Accept
        ' 
        Accept.DisplayStyle = ToolStripItemDisplayStyle.Image
        Accept.Image = My.Resources.Resources.ACCEPT_DK
        Accept.ImageTransparentColor = Color.Transparent
        Accept.Name = "Accept"
        Accept.Size = New Size(22, 20)
        Accept.Tag = "ACCEPT"
        Accept.Text = "OK"
        ' 
        ' ComBar
        ' 
        ComBar.Anchor = AnchorStyles.Top
        ComBar.Dock = DockStyle.None
        ComBar.GripStyle = ToolStripGripStyle.Hidden
        ComBar.Items.AddRange(New ToolStripItem() {Accept, Cancel, HorOne, SelAll, SelNon, HorTwo, TbrSav, HorThr, TbrDel, TbrCpy, ToolStripSeparator1, TbrBro, TbrTbl, TbrExl, TbrWrd, HorFou, ShoHlp})
        ComBar.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow
        ComBar.Location = New Point(0, 25)
        ComBar.Name = "ComBar"
        ComBar.Padding = New Padding(0)
        ComBar.RenderMode = ToolStripRenderMode.System
        ComBar.Size = New Size(23, 308)
        ' 
        ' Cancel
        ' 
        Cancel.DisplayStyle = ToolStripItemDisplayStyle.Image
        Cancel.Image = My.Resources.Resources.CANCEL_DK
        Cancel.ImageTransparentColor = Color.Transparent
        Cancel.Name = "Cancel"
        Cancel.Size = New Size(22, 20)
        Cancel.Tag = "CANCEL"
        Cancel.Text = "Cancel"
        ' 
        ' SelAll
        ' 
        SelAll.DisplayStyle = ToolStripItemDisplayStyle.Image
        SelAll.Image = My.Resources.Resources.CHECK1_DK
        SelAll.ImageTransparentColor = Color.Transparent
        SelAll.Name = "SelAll"
        SelAll.Size = New Size(22, 20)
        SelAll.Tag = "CHECK1"
        SelAll.Text = "Select All"
        ' 
        ' SelNon
        ' 
        SelNon.DisplayStyle = ToolStripItemDisplayStyle.Image
        SelNon.Image = My.Resources.Resources.CHECK0_DK
        SelNon.ImageTransparentColor = Color.Transparent
        SelNon.Name = "SelNon"
        SelNon.Size = New Size(22, 20)
        SelNon.Tag = "CHECK0"
        SelNon.Text = "Clear All"
        ' 
        ' TbrDel
        ' 
        TbrDel.DisplayStyle = ToolStripItemDisplayStyle.Image
        TbrDel.Image = My.Resources.Resources.DELETE_DK
        TbrDel.ImageTransparentColor = Color.Transparent
        TbrDel.Name = "TbrDel"
        TbrDel.Size = New Size(22, 20)
        TbrDel.Tag = "DELETE"
        TbrDel.Text = "Delete"
        ' 
        ' TbrCpy
        ' 
        TbrCpy.DisplayStyle = ToolStripItemDisplayStyle.Image
        TbrCpy.Image = My.Resources.Resources.COPY_DK
        TbrCpy.ImageTransparentColor = Color.Transparent
        TbrCpy.Name = "TbrCpy"
        TbrCpy.Size = New Size(22, 20)
        TbrCpy.Tag = "COPY"
        TbrCpy.Text = "Copy to Clipboard"
        ' 
        ' ToolStripSeparator1
        ' 
        ToolStripSeparator1.Name = "ToolStripSeparator1"
        ToolStripSeparator1.Size = New Size(22, 6)
        ' 
        ' HorFou
        ' 
        HorFou.Name = "HorFou"
        HorFou.Size = New Size(22, 6)
        ' 
        ' ShoHlp
        ' 
        ShoHlp.DisplayStyle = ToolStripItemDisplayStyle.Image
        ShoHlp.Image = My.Resources.Resources.HELP_DK
        ShoHlp.ImageTransparentColor = Color.Transparent
        ShoHlp.Name = "ShoHlp"
        ShoHlp.Size = New Size(22, 20)
        ShoHlp.Tag = "HELP"
        ShoHlp.Text = "Help"
        ' 
        ' StaStr
        ' 
        StaStr.Location = New Point(3, 424)
        StaStr.Name = "StaStr"
        StaStr.Size = New Size(622, 22)
        StaStr.SizingGrip = False
        ' 
        ' WrkPan
        ' 
        WrkPan.BorderStyle = BorderStyle.Fixed3D
        WrkPan.Controls.Add(WrkGrd)
        WrkPan.Dock = DockStyle.Fill
        WrkPan.Location = New Point(26, 28)
        WrkPan.Name = "WrkPan"
        WrkPan.Size = New Size(593, 387)
        ' 
        ' FrmLyo
        ' 
        FrmLyo.ColumnCount = 2
        FrmLyo.ColumnStyles.Add(New ColumnStyle())
        FrmLyo.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100F))
        FrmLyo.Controls.Add(WrkPan, 1, 1)
        FrmLyo.Controls.Add(EdtBar, 1, 0)
        FrmLyo.Controls.Add(ComBar, 0, 1)
        FrmLyo.Dock = DockStyle.Fill
        FrmLyo.Location = New Point(3, 6)
        FrmLyo.Name = "FrmLyo"
        FrmLyo.RowCount = 2
        FrmLyo.RowStyles.Add(New RowStyle())
        FrmLyo.RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
        FrmLyo.RowStyles.Add(New RowStyle(SizeType.Absolute, 20F))
        FrmLyo.Size = New Size(622, 418)
        ' 
        ' PntEditSpread
        ' 
        ClientSize = New Size(628, 446)
        Controls.Add(FrmLyo)
        Controls.Add(StaStr)
        MaximizeBox = False
        MinimizeBox = False
        MinimumSize = New Size(500, 400)
        Name = "PntEditSpread"
        Padding = New Padding(3, 6, 3, 0)
        ShowIcon = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Text = "Point Spreadsheet"
        ConMnu.ResumeLayout(False)
        EdtBar.ResumeLayout(False)
        EdtBar.PerformLayout()
        ComBar.ResumeLayout(False)
        ComBar.PerformLayout()
        WrkPan.ResumeLayout(False)
        FrmLyo.ResumeLayout(False)
        FrmLyo.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents EdtBar As ToolStrip
    Friend WithEvents WrkGrd As DataGridView
    Friend WithEvents ActLst As ToolStripComboBox
    Friend WithEvents CmdBeg As ToolStripButton
    Friend WithEvents ActLbl As ToolStripLabel
    Friend WithEvents LabOne As ToolStripLabel
    Friend WithEvents ValOne As ToolStripTextBox
    Friend WithEvents ComBar As ToolStrip
    Friend WithEvents HorOne As ToolStripSeparator
    Friend WithEvents TbrSav As ToolStripButton
    Friend WithEvents TbrBro As ToolStripButton
    Friend WithEvents HorTwo As ToolStripSeparator
    Friend WithEvents TbrTbl As ToolStripButton
    Friend WithEvents TbrExl As ToolStripButton
    Friend WithEvents TbrWrd As ToolStripButton
    Friend WithEvents HorThr As ToolStripSeparator
    Friend WithEvents Accept As ToolStripButton
    Friend WithEvents StaStr As StatusStrip
    Friend WithEvents Cancel As ToolStripButton
    Friend WithEvents ShoHlp As ToolStripButton
    Friend WithEvents WrkPan As Panel
    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents TooTip As ToolTip
    Friend WithEvents ConMnu As ContextMenuStrip
    Friend WithEvents SelFly As ToolStripMenuItem
    Friend WithEvents SelDup As ToolStripMenuItem
    Friend WithEvents SelRng As ToolStripMenuItem
    Friend WithEvents LabTwo As ToolStripLabel
    Friend WithEvents ValTwo As ToolStripTextBox
    Friend WithEvents SelAll As ToolStripButton
    Friend WithEvents SelNon As ToolStripButton
    Friend WithEvents TbrCpy As ToolStripButton
    Friend WithEvents HorFou As ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents TbrDel As ToolStripButton
End Class
