<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PntFileCompare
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
        Me.PriFrm = New System.Windows.Forms.GroupBox()
        Me.PriLbl = New System.Windows.Forms.Label()
        Me.PriFil = New System.Windows.Forms.TextBox()
        Me.PriSel = New System.Windows.Forms.Button()
        Me.SecFrm = New System.Windows.Forms.GroupBox()
        Me.SecLbl = New System.Windows.Forms.Label()
        Me.SecFil = New System.Windows.Forms.TextBox()
        Me.SecSel = New System.Windows.Forms.Button()
        Me.TolFrm = New System.Windows.Forms.GroupBox()
        Me.HorLbl = New System.Windows.Forms.Label()
        Me.HorTol = New System.Windows.Forms.TextBox()
        Me.VerLbl = New System.Windows.Forms.Label()
        Me.VerTol = New System.Windows.Forms.TextBox()
        Me.ShoAll = New System.Windows.Forms.CheckBox()
        Me.GenRep = New System.Windows.Forms.Button()
        Me.WrkGrd = New System.Windows.Forms.DataGridView()
        Me.StaLbl = New System.Windows.Forms.Label()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.WrkTbr.SuspendLayout()
        Me.PriFrm.SuspendLayout()
        Me.SecFrm.SuspendLayout()
        Me.TolFrm.SuspendLayout()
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
        'PriFrm
        '
        Me.PriFrm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PriFrm.Controls.Add(Me.PriLbl)
        Me.PriFrm.Controls.Add(Me.PriFil)
        Me.PriFrm.Controls.Add(Me.PriSel)
        Me.PriFrm.Location = New System.Drawing.Point(6, 28)
        Me.PriFrm.Name = "PriFrm"
        Me.PriFrm.Size = New System.Drawing.Size(628, 50)
        Me.PriFrm.Text = "Primary File"
        '
        'PriLbl
        '
        Me.PriLbl.Location = New System.Drawing.Point(6, 22)
        Me.PriLbl.Name = "PriLbl"
        Me.PriLbl.AutoSize = True
        Me.PriLbl.Text = "File Name:"
        '
        'PriFil
        '
        Me.PriFil.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PriFil.Location = New System.Drawing.Point(76, 19)
        Me.PriFil.Name = "PriFil"
        Me.PriFil.Size = New System.Drawing.Size(470, 20)
        '
        'PriSel
        '
        Me.PriSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PriSel.Location = New System.Drawing.Point(552, 17)
        Me.PriSel.Name = "PriSel"
        Me.PriSel.Size = New System.Drawing.Size(70, 23)
        Me.PriSel.Text = "Select ..."
        '
        'SecFrm
        '
        Me.SecFrm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SecFrm.Controls.Add(Me.SecLbl)
        Me.SecFrm.Controls.Add(Me.SecFil)
        Me.SecFrm.Controls.Add(Me.SecSel)
        Me.SecFrm.Location = New System.Drawing.Point(6, 84)
        Me.SecFrm.Name = "SecFrm"
        Me.SecFrm.Size = New System.Drawing.Size(628, 50)
        Me.SecFrm.Text = "Secondary File"
        '
        'SecLbl
        '
        Me.SecLbl.Location = New System.Drawing.Point(6, 22)
        Me.SecLbl.Name = "SecLbl"
        Me.SecLbl.AutoSize = True
        Me.SecLbl.Text = "File Name:"
        '
        'SecFil
        '
        Me.SecFil.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SecFil.Location = New System.Drawing.Point(76, 19)
        Me.SecFil.Name = "SecFil"
        Me.SecFil.Size = New System.Drawing.Size(470, 20)
        '
        'SecSel
        '
        Me.SecSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SecSel.Location = New System.Drawing.Point(552, 17)
        Me.SecSel.Name = "SecSel"
        Me.SecSel.Size = New System.Drawing.Size(70, 23)
        Me.SecSel.Text = "Select ..."
        '
        'TolFrm
        '
        Me.TolFrm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TolFrm.Controls.Add(Me.HorLbl)
        Me.TolFrm.Controls.Add(Me.HorTol)
        Me.TolFrm.Controls.Add(Me.VerLbl)
        Me.TolFrm.Controls.Add(Me.VerTol)
        Me.TolFrm.Controls.Add(Me.ShoAll)
        Me.TolFrm.Controls.Add(Me.GenRep)
        Me.TolFrm.Location = New System.Drawing.Point(6, 140)
        Me.TolFrm.Name = "TolFrm"
        Me.TolFrm.Size = New System.Drawing.Size(628, 50)
        Me.TolFrm.Text = "Tolerances"
        '
        'HorLbl
        '
        Me.HorLbl.Location = New System.Drawing.Point(6, 22)
        Me.HorLbl.Name = "HorLbl"
        Me.HorLbl.AutoSize = True
        Me.HorLbl.Text = "Horizontal:"
        '
        'HorTol
        '
        Me.HorTol.Location = New System.Drawing.Point(76, 19)
        Me.HorTol.Name = "HorTol"
        Me.HorTol.Size = New System.Drawing.Size(80, 20)
        '
        'VerLbl
        '
        Me.VerLbl.Location = New System.Drawing.Point(170, 22)
        Me.VerLbl.Name = "VerLbl"
        Me.VerLbl.AutoSize = True
        Me.VerLbl.Text = "Vertical:"
        '
        'VerTol
        '
        Me.VerTol.Location = New System.Drawing.Point(226, 19)
        Me.VerTol.Name = "VerTol"
        Me.VerTol.Size = New System.Drawing.Size(80, 20)
        '
        'ShoAll
        '
        Me.ShoAll.Location = New System.Drawing.Point(322, 21)
        Me.ShoAll.Name = "ShoAll"
        Me.ShoAll.AutoSize = True
        Me.ShoAll.Text = "Show Matching Points"
        '
        'GenRep
        '
        Me.GenRep.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GenRep.Location = New System.Drawing.Point(532, 17)
        Me.GenRep.Name = "GenRep"
        Me.GenRep.Size = New System.Drawing.Size(90, 23)
        Me.GenRep.Text = "Compare"
        '
        'WrkGrd
        '
        Me.WrkGrd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WrkGrd.AllowUserToAddRows = False
        Me.WrkGrd.AllowUserToDeleteRows = False
        Me.WrkGrd.RowHeadersVisible = False
        Me.WrkGrd.ReadOnly = True
        Me.WrkGrd.Location = New System.Drawing.Point(6, 196)
        Me.WrkGrd.Name = "WrkGrd"
        Me.WrkGrd.Size = New System.Drawing.Size(628, 220)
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
        'PntFileCompare
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(640, 480)
        Me.Controls.Add(Me.WrkTbr)
        Me.Controls.Add(Me.PriFrm)
        Me.Controls.Add(Me.SecFrm)
        Me.Controls.Add(Me.TolFrm)
        Me.Controls.Add(Me.WrkGrd)
        Me.Controls.Add(Me.StaLbl)
        Me.Controls.Add(Me.ShoHlp)
        Me.Controls.Add(Me.Cancel)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(480, 300)
        Me.Name = "PntFileCompare"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Point File Compare"
        Me.WrkTbr.ResumeLayout(False)
        Me.WrkTbr.PerformLayout()
        Me.PriFrm.ResumeLayout(False)
        Me.PriFrm.PerformLayout()
        Me.SecFrm.ResumeLayout(False)
        Me.SecFrm.PerformLayout()
        Me.TolFrm.ResumeLayout(False)
        Me.TolFrm.PerformLayout()
        CType(Me.WrkGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents WrkTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrBro As System.Windows.Forms.ToolStripButton
    Friend WithEvents PriFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PriLbl As System.Windows.Forms.Label
    Friend WithEvents PriFil As System.Windows.Forms.TextBox
    Friend WithEvents PriSel As System.Windows.Forms.Button
    Friend WithEvents SecFrm As System.Windows.Forms.GroupBox
    Friend WithEvents SecLbl As System.Windows.Forms.Label
    Friend WithEvents SecFil As System.Windows.Forms.TextBox
    Friend WithEvents SecSel As System.Windows.Forms.Button
    Friend WithEvents TolFrm As System.Windows.Forms.GroupBox
    Friend WithEvents HorLbl As System.Windows.Forms.Label
    Friend WithEvents HorTol As System.Windows.Forms.TextBox
    Friend WithEvents VerLbl As System.Windows.Forms.Label
    Friend WithEvents VerTol As System.Windows.Forms.TextBox
    Friend WithEvents ShoAll As System.Windows.Forms.CheckBox
    Friend WithEvents GenRep As System.Windows.Forms.Button
    Friend WithEvents WrkGrd As System.Windows.Forms.DataGridView
    Friend WithEvents StaLbl As System.Windows.Forms.Label
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
End Class
