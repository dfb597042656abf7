<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PntInqStakeout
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
        Me.WrkTbr = New System.Windows.Forms.ToolStrip()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.TbrBro = New System.Windows.Forms.ToolStripButton()
        Me.SetFrm = New System.Windows.Forms.GroupBox()
        Me.OccLbl = New System.Windows.Forms.Label()
        Me.OccPnt = New System.Windows.Forms.TextBox()
        Me.BakLbl = New System.Windows.Forms.Label()
        Me.BakPnt = New System.Windows.Forms.TextBox()
        Me.GrpLbl = New System.Windows.Forms.Label()
        Me.GrpLst = New System.Windows.Forms.ComboBox()
        Me.AliLbl = New System.Windows.Forms.Label()
        Me.AliLst = New System.Windows.Forms.ComboBox()
        Me.GenRep = New System.Windows.Forms.Button()
        Me.WrkGrd = New System.Windows.Forms.DataGridView()
        Me.StaLbl = New System.Windows.Forms.Label()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.WrkTbr.SuspendLayout()
        Me.SetFrm.SuspendLayout()
        CType(Me.WrkGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WrkTbr
        '
        Me.WrkTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrCpy, Me.TbrSav, Me.TbrBro})
        Me.WrkTbr.Location = New System.Drawing.Point(0, 0)
        Me.WrkTbr.Name = "WrkTbr"
        Me.WrkTbr.Size = New System.Drawing.Size(640, 25)
        '
        'TbrCpy
        '
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Text = "Copy"
        Me.TbrCpy.ToolTipText = "Copy Grid To Clipboard"
        '
        'TbrSav
        '
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Text = "Save"
        Me.TbrSav.ToolTipText = "Save Grid To File"
        '
        'TbrBro
        '
        Me.TbrBro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TbrBro.Name = "TbrBro"
        Me.TbrBro.Text = "Browser"
        Me.TbrBro.ToolTipText = "Display In Browser"
        '
        'SetFrm
        '
        Me.SetFrm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SetFrm.Controls.Add(Me.OccLbl)
        Me.SetFrm.Controls.Add(Me.OccPnt)
        Me.SetFrm.Controls.Add(Me.BakLbl)
        Me.SetFrm.Controls.Add(Me.BakPnt)
        Me.SetFrm.Controls.Add(Me.GrpLbl)
        Me.SetFrm.Controls.Add(Me.GrpLst)
        Me.SetFrm.Controls.Add(Me.AliLbl)
        Me.SetFrm.Controls.Add(Me.AliLst)
        Me.SetFrm.Controls.Add(Me.GenRep)
        Me.SetFrm.Location = New System.Drawing.Point(6, 28)
        Me.SetFrm.Name = "SetFrm"
        Me.SetFrm.Size = New System.Drawing.Size(628, 76)
        Me.SetFrm.Text = "Instrument Setup"
        '
        'OccLbl
        '
        Me.OccLbl.Location = New System.Drawing.Point(6, 22)
        Me.OccLbl.Name = "OccLbl"
        Me.OccLbl.AutoSize = True
        Me.OccLbl.Text = "Occupied Point:"
        '
        'OccPnt
        '
        Me.OccPnt.Location = New System.Drawing.Point(96, 19)
        Me.OccPnt.Name = "OccPnt"
        Me.OccPnt.Size = New System.Drawing.Size(80, 20)
        '
        'BakLbl
        '
        Me.BakLbl.Location = New System.Drawing.Point(190, 22)
        Me.BakLbl.Name = "BakLbl"
        Me.BakLbl.AutoSize = True
        Me.BakLbl.Text = "Backsight Point:"
        '
        'BakPnt
        '
        Me.BakPnt.Location = New System.Drawing.Point(286, 19)
        Me.BakPnt.Name = "BakPnt"
        Me.BakPnt.Size = New System.Drawing.Size(80, 20)
        '
        'GrpLbl
        '
        Me.GrpLbl.Location = New System.Drawing.Point(6, 49)
        Me.GrpLbl.Name = "GrpLbl"
        Me.GrpLbl.AutoSize = True
        Me.GrpLbl.Text = "Point Group:"
        '
        'GrpLst
        '
        Me.GrpLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GrpLst.Location = New System.Drawing.Point(96, 46)
        Me.GrpLst.Name = "GrpLst"
        Me.GrpLst.Size = New System.Drawing.Size(200, 21)
        '
        'AliLbl
        '
        Me.AliLbl.Location = New System.Drawing.Point(310, 49)
        Me.AliLbl.Name = "AliLbl"
        Me.AliLbl.AutoSize = True
        Me.AliLbl.Text = "Alignment:"
        '
        'AliLst
        '
        Me.AliLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AliLst.Location = New System.Drawing.Point(376, 46)
        Me.AliLst.Name = "AliLst"
        Me.AliLst.Size = New System.Drawing.Size(150, 21)
        '
        'GenRep
        '
        Me.GenRep.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GenRep.Location = New System.Drawing.Point(532, 44)
        Me.GenRep.Name = "GenRep"
        Me.GenRep.Size = New System.Drawing.Size(90, 23)
        Me.GenRep.Text = "Report"
        '
        'WrkGrd
        '
        Me.WrkGrd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WrkGrd.AllowUserToAddRows = False
        Me.WrkGrd.AllowUserToDeleteRows = False
        Me.WrkGrd.RowHeadersVisible = False
        Me.WrkGrd.ReadOnly = True
        Me.WrkGrd.Location = New System.Drawing.Point(6, 110)
        Me.WrkGrd.Name = "WrkGrd"
        Me.WrkGrd.Size = New System.Drawing.Size(628, 306)
        '
        'StaLbl
        '
        Me.StaLbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StaLbl.Location = New System.Drawing.Point(6, 424)
        Me.StaLbl.Name = "StaLbl"
        Me.StaLbl.Size = New System.Drawing.Size(628, 18)
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.Location = New System.Drawing.Point(6, 448)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(90, 25)
        Me.ShoHlp.Text = "Help"
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.Location = New System.Drawing.Point(544, 448)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(90, 25)
        Me.Cancel.Text = "Close"
        '
        'PntInqStakeout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(640, 480)
        Me.Controls.Add(Me.WrkTbr)
        Me.Controls.Add(Me.SetFrm)
        Me.Controls.Add(Me.WrkGrd)
        Me.Controls.Add(Me.StaLbl)
        Me.Controls.Add(Me.ShoHlp)
        Me.Controls.Add(Me.Cancel)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(480, 300)
        Me.Name = "PntInqStakeout"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Stakeout Report"
        Me.WrkTbr.ResumeLayout(False)
        Me.WrkTbr.PerformLayout()
        Me.SetFrm.ResumeLayout(False)
        Me.SetFrm.PerformLayout()
        CType(Me.WrkGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents WrkTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrBro As System.Windows.Forms.ToolStripButton
    Friend WithEvents SetFrm As System.Windows.Forms.GroupBox
    Friend WithEvents OccLbl As System.Windows.Forms.Label
    Friend WithEvents OccPnt As System.Windows.Forms.TextBox
    Friend WithEvents BakLbl As System.Windows.Forms.Label
    Friend WithEvents BakPnt As System.Windows.Forms.TextBox
    Friend WithEvents GrpLbl As System.Windows.Forms.Label
    Friend WithEvents GrpLst As System.Windows.Forms.ComboBox
    Friend WithEvents AliLbl As System.Windows.Forms.Label
    Friend WithEvents AliLst As System.Windows.Forms.ComboBox
    Friend WithEvents GenRep As System.Windows.Forms.Button
    Friend WithEvents WrkGrd As System.Windows.Forms.DataGridView
    Friend WithEvents StaLbl As System.Windows.Forms.Label
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
End Class
