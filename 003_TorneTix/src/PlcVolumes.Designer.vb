<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlcVolumes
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.WrkGrd = New System.Windows.Forms.DataGridView
        Me.TooBar = New System.Windows.Forms.ToolStrip
        Me.TbrMth = New System.Windows.Forms.ToolStripComboBox
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator
        Me.GrpLst = New System.Windows.Forms.ToolStripComboBox
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.GraStr = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.HorLbl = New System.Windows.Forms.ToolStripLabel
        Me.HorDiv = New System.Windows.Forms.ToolStripTextBox
        Me.IncLbl = New System.Windows.Forms.ToolStripLabel
        Me.ElvInc = New System.Windows.Forms.ToolStripTextBox
        Me.SclLab = New System.Windows.Forms.ToolStripLabel
        Me.SclFac = New System.Windows.Forms.ToolStripTextBox
        Me.TbrGra = New System.Windows.Forms.ToolStripButton
        Me.SelPol = New System.Windows.Forms.ToolStripButton
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton
        Me.TbrSav = New System.Windows.Forms.ToolStripButton
        Me.TbrBro = New System.Windows.Forms.ToolStripButton
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton
        Me.TbrExl = New System.Windows.Forms.ToolStripButton
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton
        Me.TooBar.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.GraStr.SuspendLayout()
        Me.SuspendLayout()
        '
        'WrkGrd
        '
        Me.WrkGrd.AllowUserToAddRows = False
        Me.WrkGrd.AllowUserToDeleteRows = False
        Me.WrkGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.WrkGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.WrkGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.WrkGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WrkGrd.Location = New System.Drawing.Point(3, 29)
        Me.WrkGrd.MultiSelect = False
        Me.WrkGrd.Name = "WrkGrd"
        Me.WrkGrd.RowHeadersVisible = False
        Me.WrkGrd.RowTemplate.Height = 18
        Me.WrkGrd.Size = New System.Drawing.Size(430, 152)
        '
        'TooBar
        '
        Me.TooBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TooBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrMth, Me.SepOne, Me.SelPol, Me.GrpLst, Me.SepTwo, Me.TbrCpy, Me.TbrSav, Me.TbrBro, Me.TbrTbl, Me.TbrExl, Me.TbrWrd, Me.ShoHlp})
        Me.TooBar.Location = New System.Drawing.Point(0, 0)
        Me.TooBar.Name = "TooBar"
        Me.TooBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.TooBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TooBar.Size = New System.Drawing.Size(436, 26)
        '
        'TbrMth
        '
        Me.TbrMth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TbrMth.Items.AddRange(New Object() {"ContourArea", "TrueVolume"})
        Me.TbrMth.Name = "TbrMth"
        Me.TbrMth.Size = New System.Drawing.Size(99, 23)
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 23)
        '
        'GrpLst
        '
        Me.GrpLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GrpLst.Enabled = False
        Me.GrpLst.Name = "GrpLst"
        Me.GrpLst.Size = New System.Drawing.Size(121, 23)
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 23)
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.GraStr, 0, 2)
        Me.FrmLyo.Controls.Add(Me.TooBar, 0, 0)
        Me.FrmLyo.Controls.Add(Me.WrkGrd, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 6)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(436, 210)
        '
        'GraStr
        '
        Me.GraStr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GraStr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.GraStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrGra, Me.ToolStripSeparator2, Me.HorLbl, Me.HorDiv, Me.IncLbl, Me.ElvInc, Me.SclLab, Me.SclFac})
        Me.GraStr.Location = New System.Drawing.Point(0, 184)
        Me.GraStr.Name = "GraStr"
        Me.GraStr.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.GraStr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.GraStr.Size = New System.Drawing.Size(436, 26)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 23)
        '
        'HorLbl
        '
        Me.HorLbl.Name = "HorLbl"
        Me.HorLbl.Size = New System.Drawing.Size(74, 20)
        Me.HorLbl.Text = "Horz Divisor:"
        '
        'HorDiv
        '
        Me.HorDiv.Name = "HorDiv"
        Me.HorDiv.Size = New System.Drawing.Size(45, 23)
        '
        'IncLbl
        '
        Me.IncLbl.Name = "IncLbl"
        Me.IncLbl.Size = New System.Drawing.Size(88, 20)
        Me.IncLbl.Text = "Elev Increment:"
        '
        'ElvInc
        '
        Me.ElvInc.Name = "ElvInc"
        Me.ElvInc.Size = New System.Drawing.Size(45, 23)
        '
        'SclLab
        '
        Me.SclLab.Name = "SclLab"
        Me.SclLab.Size = New System.Drawing.Size(69, 20)
        Me.SclLab.Text = "Insert Scale:"
        '
        'SclFac
        '
        Me.SclFac.Name = "SclFac"
        Me.SclFac.Size = New System.Drawing.Size(45, 23)
        '
        'TbrGra
        '
        Me.TbrGra.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrGra.Image = Global.TorneTix.My.Resources.Resources.GRAPH_DK
        Me.TbrGra.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrGra.Name = "TbrGra"
        Me.TbrGra.Size = New System.Drawing.Size(23, 20)
        Me.TbrGra.Tag = "GRAPH"
        Me.TbrGra.Text = "Stage Graph"
        '
        'SelPol
        '
        Me.SelPol.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelPol.Image = Global.TorneTix.My.Resources.Resources.PICKHOL_DK
        Me.SelPol.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SelPol.Name = "SelPol"
        Me.SelPol.Size = New System.Drawing.Size(23, 20)
        Me.SelPol.Tag = "PICKHOL"
        Me.SelPol.Text = "Select Polylines"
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
        'TbrBro
        '
        Me.TbrBro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrBro.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.TbrBro.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrBro.Name = "TbrBro"
        Me.TbrBro.Size = New System.Drawing.Size(23, 20)
        Me.TbrBro.Tag = "PRINT"
        Me.TbrBro.Text = "Display in Browser"
        '
        'TbrTbl
        '
        Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrTbl.Image = Global.TorneTix.My.Resources.Resources.CAD_DK
        Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrTbl.Name = "TbrTbl"
        Me.TbrTbl.Size = New System.Drawing.Size(23, 20)
        Me.TbrTbl.Tag = "CAD"
        Me.TbrTbl.Text = "Send to CAD"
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
        'ShoHlp
        '
        Me.ShoHlp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = Global.TorneTix.My.Resources.Resources.HELP_DK
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(23, 20)
        Me.ShoHlp.Tag = "HELP"
        Me.ShoHlp.Text = "Show Help"
        '
        'PlcVolumes
        '
        Me.ClientSize = New System.Drawing.Size(442, 219)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(450, 250)
        Me.Name = "PlcVolumes"
        Me.Padding = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PolyContour Volumes"
        Me.TooBar.ResumeLayout(False)
        Me.TooBar.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.GraStr.ResumeLayout(False)
        Me.GraStr.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WrkGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TooBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrBro As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SelPol As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents GrpLst As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents TbrMth As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents GraStr As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrGra As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HorDiv As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents HorLbl As System.Windows.Forms.ToolStripLabel
    Friend WithEvents IncLbl As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ElvInc As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents SclLab As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SclFac As System.Windows.Forms.ToolStripTextBox
End Class
