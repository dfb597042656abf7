<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PntFileImport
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
        Me.InpFrm = New System.Windows.Forms.GroupBox()
        Me.InpLbl = New System.Windows.Forms.Label()
        Me.InpFil = New System.Windows.Forms.TextBox()
        Me.InpSel = New System.Windows.Forms.Button()
        Me.PntGrd = New System.Windows.Forms.DataGridView()
        Me.GrpFrm = New System.Windows.Forms.GroupBox()
        Me.GrpLbl = New System.Windows.Forms.Label()
        Me.GrpLst = New System.Windows.Forms.ComboBox()
        Me.StaLbl = New System.Windows.Forms.Label()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.InpFrm.SuspendLayout()
        CType(Me.PntGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpFrm.SuspendLayout()
        Me.SuspendLayout()
        '
        'InpFrm
        '
        Me.InpFrm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InpFrm.Controls.Add(Me.InpLbl)
        Me.InpFrm.Controls.Add(Me.InpFil)
        Me.InpFrm.Controls.Add(Me.InpSel)
        Me.InpFrm.Location = New System.Drawing.Point(6, 6)
        Me.InpFrm.Name = "InpFrm"
        Me.InpFrm.Size = New System.Drawing.Size(628, 50)
        Me.InpFrm.Text = "Input File"
        '
        'InpLbl
        '
        Me.InpLbl.Location = New System.Drawing.Point(6, 22)
        Me.InpLbl.Name = "InpLbl"
        Me.InpLbl.AutoSize = True
        Me.InpLbl.Text = "File Name:"
        '
        'InpFil
        '
        Me.InpFil.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InpFil.Location = New System.Drawing.Point(76, 19)
        Me.InpFil.Name = "InpFil"
        Me.InpFil.Size = New System.Drawing.Size(470, 20)
        '
        'InpSel
        '
        Me.InpSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InpSel.Location = New System.Drawing.Point(552, 17)
        Me.InpSel.Name = "InpSel"
        Me.InpSel.Size = New System.Drawing.Size(70, 23)
        Me.InpSel.Text = "Select ..."
        '
        'PntGrd
        '
        Me.PntGrd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PntGrd.AllowUserToAddRows = False
        Me.PntGrd.AllowUserToDeleteRows = False
        Me.PntGrd.RowHeadersVisible = False
        Me.PntGrd.ReadOnly = True
        Me.PntGrd.Location = New System.Drawing.Point(6, 62)
        Me.PntGrd.Name = "PntGrd"
        Me.PntGrd.Size = New System.Drawing.Size(628, 248)
        '
        'GrpFrm
        '
        Me.GrpFrm.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpFrm.Controls.Add(Me.GrpLbl)
        Me.GrpFrm.Controls.Add(Me.GrpLst)
        Me.GrpFrm.Location = New System.Drawing.Point(6, 316)
        Me.GrpFrm.Name = "GrpFrm"
        Me.GrpFrm.Size = New System.Drawing.Size(628, 50)
        Me.GrpFrm.Text = "Drawing Points"
        '
        'GrpLbl
        '
        Me.GrpLbl.Location = New System.Drawing.Point(6, 22)
        Me.GrpLbl.Name = "GrpLbl"
        Me.GrpLbl.AutoSize = True
        Me.GrpLbl.Text = "Point Group:"
        '
        'GrpLst
        '
        Me.GrpLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpLst.Location = New System.Drawing.Point(76, 19)
        Me.GrpLst.Name = "GrpLst"
        Me.GrpLst.Size = New System.Drawing.Size(546, 21)
        '
        'StaLbl
        '
        Me.StaLbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StaLbl.Location = New System.Drawing.Point(6, 384)
        Me.StaLbl.Name = "StaLbl"
        Me.StaLbl.Size = New System.Drawing.Size(628, 18)
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.Location = New System.Drawing.Point(6, 408)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(90, 25)
        Me.ShoHlp.Text = "Help"
        '
        'Accept
        '
        Me.Accept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.Location = New System.Drawing.Point(448, 408)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(90, 25)
        Me.Accept.Text = "Import"
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.Location = New System.Drawing.Point(544, 408)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(90, 25)
        Me.Cancel.Text = "Cancel"
        '
        'PntFileImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(640, 440)
        Me.Controls.Add(Me.InpFrm)
        Me.Controls.Add(Me.PntGrd)
        Me.Controls.Add(Me.GrpFrm)
        Me.Controls.Add(Me.StaLbl)
        Me.Controls.Add(Me.ShoHlp)
        Me.Controls.Add(Me.Accept)
        Me.Controls.Add(Me.Cancel)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(480, 300)
        Me.Name = "PntFileImport"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Point File Import"
        Me.InpFrm.ResumeLayout(False)
        Me.InpFrm.PerformLayout()
        CType(Me.PntGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpFrm.ResumeLayout(False)
        Me.GrpFrm.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents InpFrm As System.Windows.Forms.GroupBox
    Friend WithEvents InpLbl As System.Windows.Forms.Label
    Friend WithEvents InpFil As System.Windows.Forms.TextBox
    Friend WithEvents InpSel As System.Windows.Forms.Button
    Friend WithEvents PntGrd As System.Windows.Forms.DataGridView
    Friend WithEvents GrpFrm As System.Windows.Forms.GroupBox
    Friend WithEvents GrpLbl As System.Windows.Forms.Label
    Friend WithEvents GrpLst As System.Windows.Forms.ComboBox
    Friend WithEvents StaLbl As System.Windows.Forms.Label
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
End Class
