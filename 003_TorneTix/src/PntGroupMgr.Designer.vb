<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PntGroupMgr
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SplCon = New System.Windows.Forms.SplitContainer()
        Me.GrpLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.DesPan = New System.Windows.Forms.Panel()
        Me.GrpDes = New System.Windows.Forms.TextBox()
        Me.PtsPan = New System.Windows.Forms.Panel()
        Me.GrpPts = New System.Windows.Forms.TextBox()
        Me.GrpPan = New System.Windows.Forms.Panel()
        Me.GrpLst = New System.Windows.Forms.ListBox()
        Me.GrpBar = New System.Windows.Forms.ToolStrip()
        Me.Accept = New System.Windows.Forms.ToolStripButton()
        Me.Cancel = New System.Windows.Forms.ToolStripButton()
        Me.GrpOne = New System.Windows.Forms.ToolStripSeparator()
        Me.GrpNew = New System.Windows.Forms.ToolStripButton()
        Me.GrpRen = New System.Windows.Forms.ToolStripButton()
        Me.GrpCpy = New System.Windows.Forms.ToolStripButton()
        Me.GrpDel = New System.Windows.Forms.ToolStripButton()
        Me.GrpTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.GrpBro = New System.Windows.Forms.ToolStripButton()
        Me.RowHid = New System.Windows.Forms.ToolStripButton()
        Me.ResLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ResPan = New System.Windows.Forms.Panel()
        Me.WrkGrd = New System.Windows.Forms.DataGridView()
        Me.ResBar = New System.Windows.Forms.ToolStrip()
        Me.ActLbl = New System.Windows.Forms.ToolStripLabel()
        Me.CmdLst = New System.Windows.Forms.ToolStripComboBox()
        Me.LabOne = New System.Windows.Forms.ToolStripLabel()
        Me.FldOne = New System.Windows.Forms.ToolStripTextBox()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.LabTwo = New System.Windows.Forms.ToolStripLabel()
        Me.FldTwo = New System.Windows.Forms.ToolStripTextBox()
        Me.CmdBeg = New System.Windows.Forms.ToolStripButton()
        Me.SplCon.Panel1.SuspendLayout()
        Me.SplCon.Panel2.SuspendLayout()
        Me.SplCon.SuspendLayout()
        Me.GrpLyo.SuspendLayout()
        Me.DesPan.SuspendLayout()
        Me.PtsPan.SuspendLayout()
        Me.GrpPan.SuspendLayout()
        Me.GrpBar.SuspendLayout()
        Me.ResLyo.SuspendLayout()
        Me.ResPan.SuspendLayout()
        Me.ResBar.SuspendLayout()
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
        Me.SplCon.Panel1.Controls.Add(Me.GrpLyo)
        Me.SplCon.Panel1.Controls.Add(Me.GrpBar)
        '
        'SplCon.Panel2
        '
        Me.SplCon.Panel2.Controls.Add(Me.ResLyo)
        Me.SplCon.Panel2.Controls.Add(Me.ResBar)
        Me.SplCon.Size = New System.Drawing.Size(711, 460)
        Me.SplCon.SplitterDistance = 201
        '
        'GrpLyo
        '
        Me.GrpLyo.ColumnCount = 1
        Me.GrpLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.GrpLyo.Controls.Add(Me.DesPan, 0, 2)
        Me.GrpLyo.Controls.Add(Me.PtsPan, 0, 1)
        Me.GrpLyo.Controls.Add(Me.GrpPan, 0, 0)
        Me.GrpLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpLyo.Location = New System.Drawing.Point(0, 25)
        Me.GrpLyo.Name = "GrpLyo"
        Me.GrpLyo.RowCount = 3
        Me.GrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.GrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.GrpLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 64.0!))
        Me.GrpLyo.Size = New System.Drawing.Size(201, 435)
        '
        'DesPan
        '
        Me.DesPan.BackColor = System.Drawing.SystemColors.Window
        Me.DesPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DesPan.Controls.Add(Me.GrpDes)
        Me.DesPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DesPan.Location = New System.Drawing.Point(3, 373)
        Me.DesPan.Name = "DesPan"
        Me.DesPan.Size = New System.Drawing.Size(195, 59)
        '
        'GrpDes
        '
        Me.GrpDes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GrpDes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpDes.Location = New System.Drawing.Point(0, 0)
        Me.GrpDes.Multiline = True
        Me.GrpDes.Name = "GrpDes"
        Me.GrpDes.Size = New System.Drawing.Size(191, 55)
        '
        'PtsPan
        '
        Me.PtsPan.BackColor = System.Drawing.SystemColors.Window
        Me.PtsPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PtsPan.Controls.Add(Me.GrpPts)
        Me.PtsPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PtsPan.Location = New System.Drawing.Point(3, 225)
        Me.PtsPan.Name = "PtsPan"
        Me.PtsPan.Size = New System.Drawing.Size(195, 142)
        '
        'GrpPts
        '
        Me.GrpPts.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GrpPts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpPts.Location = New System.Drawing.Point(0, 0)
        Me.GrpPts.Multiline = True
        Me.GrpPts.Name = "GrpPts"
        Me.GrpPts.Size = New System.Drawing.Size(191, 138)
        '
        'GrpPan
        '
        Me.GrpPan.BackColor = System.Drawing.SystemColors.Window
        Me.GrpPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.GrpPan.Controls.Add(Me.GrpLst)
        Me.GrpPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpPan.Location = New System.Drawing.Point(3, 3)
        Me.GrpPan.Name = "GrpPan"
        Me.GrpPan.Size = New System.Drawing.Size(195, 216)
        '
        'GrpLst
        '
        Me.GrpLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GrpLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpLst.FormattingEnabled = True
        Me.GrpLst.Location = New System.Drawing.Point(0, 0)
        Me.GrpLst.Name = "GrpLst"
        Me.GrpLst.Size = New System.Drawing.Size(191, 212)
        Me.GrpLst.Sorted = True
        '
        'GrpBar
        '
        Me.GrpBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.GrpBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Accept, Me.Cancel, Me.GrpOne, Me.GrpNew, Me.GrpRen, Me.GrpCpy, Me.GrpDel, Me.GrpTwo, Me.GrpBro, Me.RowHid})
        Me.GrpBar.Location = New System.Drawing.Point(0, 0)
        Me.GrpBar.Name = "GrpBar"
        Me.GrpBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.GrpBar.Size = New System.Drawing.Size(201, 25)
        '
        'Accept
        '
        Me.Accept.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Accept.Image = Global.TorneTix.My.Resources.Resources.ACCEPT_DK
        Me.Accept.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(23, 22)
        Me.Accept.Tag = "ACCEPT"
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Cancel.Image = Global.TorneTix.My.Resources.Resources.CANCEL_DK
        Me.Cancel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(23, 22)
        Me.Cancel.Tag = "CANCEL"
        Me.Cancel.Text = "Cancel"
        '
        'GrpOne
        '
        Me.GrpOne.Name = "GrpOne"
        Me.GrpOne.Size = New System.Drawing.Size(6, 25)
        '
        'GrpNew
        '
        Me.GrpNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GrpNew.Image = Global.TorneTix.My.Resources.Resources.NEW_DK
        Me.GrpNew.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.GrpNew.Name = "GrpNew"
        Me.GrpNew.Size = New System.Drawing.Size(23, 22)
        Me.GrpNew.Tag = "NEW"
        Me.GrpNew.Text = "New"
        '
        'GrpRen
        '
        Me.GrpRen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GrpRen.Image = Global.TorneTix.My.Resources.Resources.RENAME_DK
        Me.GrpRen.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.GrpRen.Name = "GrpRen"
        Me.GrpRen.Size = New System.Drawing.Size(23, 22)
        Me.GrpRen.Tag = "RENAME"
        Me.GrpRen.Text = "Rename"
        '
        'GrpCpy
        '
        Me.GrpCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GrpCpy.Image = Global.TorneTix.My.Resources.Resources.COPY_DK
        Me.GrpCpy.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.GrpCpy.Name = "GrpCpy"
        Me.GrpCpy.Size = New System.Drawing.Size(23, 22)
        Me.GrpCpy.Tag = "COPY"
        Me.GrpCpy.Text = "Copy"
        '
        'GrpDel
        '
        Me.GrpDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GrpDel.Image = Global.TorneTix.My.Resources.Resources.DELETE_DK
        Me.GrpDel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.GrpDel.Name = "GrpDel"
        Me.GrpDel.Size = New System.Drawing.Size(23, 22)
        Me.GrpDel.Tag = "DELETE"
        Me.GrpDel.Text = "Delete"
        '
        'GrpTwo
        '
        Me.GrpTwo.Name = "GrpTwo"
        Me.GrpTwo.Size = New System.Drawing.Size(6, 25)
        '
        'GrpBro
        '
        Me.GrpBro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GrpBro.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.GrpBro.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.GrpBro.Name = "GrpBro"
        Me.GrpBro.Size = New System.Drawing.Size(23, 22)
        Me.GrpBro.Tag = "PRINT"
        Me.GrpBro.Text = "Display in Browser"
        '
        'RowHid
        '
        Me.RowHid.CheckOnClick = True
        Me.RowHid.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowHid.Image = Global.TorneTix.My.Resources.Resources.GRID_DK
        Me.RowHid.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.RowHid.Name = "RowHid"
        Me.RowHid.Size = New System.Drawing.Size(23, 22)
        Me.RowHid.Tag = "GRID"
        Me.RowHid.Text = "Hide Rows on Selection"
        '
        'ResLyo
        '
        Me.ResLyo.ColumnCount = 1
        Me.ResLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ResLyo.Controls.Add(Me.ResPan, 0, 0)
        Me.ResLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResLyo.Location = New System.Drawing.Point(0, 25)
        Me.ResLyo.Name = "ResLyo"
        Me.ResLyo.RowCount = 1
        Me.ResLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ResLyo.Size = New System.Drawing.Size(506, 435)
        '
        'ResPan
        '
        Me.ResPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ResPan.Controls.Add(Me.WrkGrd)
        Me.ResPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResPan.Location = New System.Drawing.Point(3, 3)
        Me.ResPan.Name = "ResPan"
        Me.ResPan.Size = New System.Drawing.Size(500, 429)
        '
        'WrkGrd
        '
        Me.WrkGrd.AllowUserToAddRows = False
        Me.WrkGrd.AllowUserToResizeRows = False
        Me.WrkGrd.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.WrkGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.WrkGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.WrkGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WrkGrd.Location = New System.Drawing.Point(0, 0)
        Me.WrkGrd.Name = "WrkGrd"
        Me.WrkGrd.RowHeadersWidth = 26
        Me.WrkGrd.RowTemplate.Height = 18
        Me.WrkGrd.Size = New System.Drawing.Size(496, 425)
        '
        'ResBar
        '
        Me.ResBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ResBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ActLbl, Me.CmdLst, Me.LabOne, Me.FldOne, Me.ShoHlp, Me.LabTwo, Me.FldTwo, Me.CmdBeg})
        Me.ResBar.Location = New System.Drawing.Point(0, 0)
        Me.ResBar.Name = "ResBar"
        Me.ResBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ResBar.Size = New System.Drawing.Size(506, 25)
        '
        'ActLbl
        '
        Me.ActLbl.Name = "ActLbl"
        Me.ActLbl.Size = New System.Drawing.Size(45, 22)
        Me.ActLbl.Text = "Action:"
        '
        'CmdLst
        '
        Me.CmdLst.AutoSize = False
        Me.CmdLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmdLst.Items.AddRange(New Object() {"Add All", "Add Description Match", "Add Elevation Range", "Add Inside Object", "Add Inside Window", "Add Number Range", "Add Selected", "-----------------", "Remove All", "Remove Description Match", "Remove Elevation Range", "Remove Inside Object", "Remove Inside Window", "Remove Number Range", "Remove Selected"})
        Me.CmdLst.Name = "CmdLst"
        Me.CmdLst.Size = New System.Drawing.Size(180, 23)
        '
        'LabOne
        '
        Me.LabOne.Name = "LabOne"
        Me.LabOne.Size = New System.Drawing.Size(31, 22)
        Me.LabOne.Text = "Min:"
        '
        'FldOne
        '
        Me.FldOne.Name = "FldOne"
        Me.FldOne.Size = New System.Drawing.Size(72, 25)
        '
        'ShoHlp
        '
        Me.ShoHlp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = Global.TorneTix.My.Resources.Resources.HELP_DK
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(23, 22)
        Me.ShoHlp.Tag = "HELP"
        Me.ShoHlp.Text = "Help"
        '
        'LabTwo
        '
        Me.LabTwo.Name = "LabTwo"
        Me.LabTwo.Size = New System.Drawing.Size(33, 22)
        Me.LabTwo.Text = "Max:"
        '
        'FldTwo
        '
        Me.FldTwo.Name = "FldTwo"
        Me.FldTwo.Size = New System.Drawing.Size(72, 25)
        '
        'CmdBeg
        '
        Me.CmdBeg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CmdBeg.Image = Global.TorneTix.My.Resources.Resources.APPLY_DK
        Me.CmdBeg.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CmdBeg.Name = "CmdBeg"
        Me.CmdBeg.Size = New System.Drawing.Size(23, 22)
        Me.CmdBeg.Tag = "APPLY"
        Me.CmdBeg.Text = "Process Command"
        '
        'PntGroupMgr
        '
        Me.ClientSize = New System.Drawing.Size(717, 466)
        Me.Controls.Add(Me.SplCon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(725, 300)
        Me.Name = "PntGroupMgr"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Point Group Manager"
        Me.SplCon.Panel1.ResumeLayout(False)
        Me.SplCon.Panel1.PerformLayout()
        Me.SplCon.Panel2.ResumeLayout(False)
        Me.SplCon.Panel2.PerformLayout()
        Me.SplCon.ResumeLayout(False)
        Me.GrpLyo.ResumeLayout(False)
        Me.DesPan.ResumeLayout(False)
        Me.DesPan.PerformLayout()
        Me.PtsPan.ResumeLayout(False)
        Me.PtsPan.PerformLayout()
        Me.GrpPan.ResumeLayout(False)
        Me.GrpBar.ResumeLayout(False)
        Me.GrpBar.PerformLayout()
        Me.ResLyo.ResumeLayout(False)
        Me.ResPan.ResumeLayout(False)
        Me.ResBar.ResumeLayout(False)
        Me.ResBar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplCon As System.Windows.Forms.SplitContainer
    Friend WithEvents GrpPan As System.Windows.Forms.Panel
    Friend WithEvents GrpLst As System.Windows.Forms.ListBox
    Friend WithEvents GrpBar As System.Windows.Forms.ToolStrip
    Friend WithEvents GrpNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents ResPan As System.Windows.Forms.Panel
    Friend WithEvents ResBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ActLbl As System.Windows.Forms.ToolStripLabel
    Friend WithEvents CmdLst As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents LabOne As System.Windows.Forms.ToolStripLabel
    Friend WithEvents FldOne As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents CmdBeg As System.Windows.Forms.ToolStripButton
    Friend WithEvents GrpLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PtsPan As System.Windows.Forms.Panel
    Friend WithEvents GrpPts As System.Windows.Forms.TextBox
    Friend WithEvents ResLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents GrpCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents GrpDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents GrpTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DesPan As System.Windows.Forms.Panel
    Friend WithEvents GrpDes As System.Windows.Forms.TextBox
    Friend WithEvents GrpRen As System.Windows.Forms.ToolStripButton
    Friend WithEvents LabTwo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents FldTwo As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents WrkGrd As System.Windows.Forms.DataGridView
    Friend WithEvents Accept As System.Windows.Forms.ToolStripButton
    Friend WithEvents Cancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents GrpOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GrpBro As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowHid As System.Windows.Forms.ToolStripButton
End Class
