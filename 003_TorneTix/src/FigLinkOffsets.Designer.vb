<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FigLinkOffsets
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.BasSel = New System.Windows.Forms.Button()
        Me.BasRes = New System.Windows.Forms.Label()
        Me.DirLab = New System.Windows.Forms.Label()
        Me.OfsDir = New System.Windows.Forms.ComboBox()
        Me.OfsGrd = New System.Windows.Forms.DataGridView()
        Me.OfsHor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OfsVer = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OfsHan = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'BasSel
        '
        Me.BasSel.Name = "BasSel"
        Me.BasSel.Location = New System.Drawing.Point(8, 8)
        Me.BasSel.Size = New System.Drawing.Size(110, 25)
        Me.BasSel.Text = "Base Figure..."
        Me.BasSel.UseVisualStyleBackColor = True
        '
        'BasRes
        '
        Me.BasRes.Name = "BasRes"
        Me.BasRes.Location = New System.Drawing.Point(126, 12)
        Me.BasRes.Size = New System.Drawing.Size(300, 20)
        Me.BasRes.Text = "No Figure Selected"
        '
        'DirLab
        '
        Me.DirLab.Name = "DirLab"
        Me.DirLab.Location = New System.Drawing.Point(8, 44)
        Me.DirLab.Size = New System.Drawing.Size(70, 20)
        Me.DirLab.Text = "Direction:"
        '
        'OfsDir
        '
        Me.OfsDir.Name = "OfsDir"
        Me.OfsDir.Location = New System.Drawing.Point(84, 40)
        Me.OfsDir.Size = New System.Drawing.Size(100, 21)
        Me.OfsDir.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OfsDir.Items.AddRange(New Object() {"Left", "Right"})
        '
        'OfsGrd
        '
        Me.OfsGrd.Name = "OfsGrd"
        Me.OfsGrd.Location = New System.Drawing.Point(8, 70)
        Me.OfsGrd.Size = New System.Drawing.Size(420, 220)
        Me.OfsGrd.AllowUserToAddRows = True
        Me.OfsGrd.RowHeadersVisible = False
        Me.OfsGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        '
        'OfsHor
        '
        Me.OfsHor.Name = "OfsHor"
        Me.OfsHor.HeaderText = "Horizontal"
        '
        'OfsVer
        '
        Me.OfsVer.Name = "OfsVer"
        Me.OfsVer.HeaderText = "Vertical"
        '
        'OfsHan
        '
        Me.OfsHan.Name = "OfsHan"
        Me.OfsHan.HeaderText = "Linked Figure"
        Me.OfsHan.ReadOnly = True
        '
        'ShoHlp
        '
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Location = New System.Drawing.Point(8, 298)
        Me.ShoHlp.Size = New System.Drawing.Size(90, 25)
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'Accept
        '
        Me.Accept.Name = "Accept"
        Me.Accept.Location = New System.Drawing.Point(242, 298)
        Me.Accept.Size = New System.Drawing.Size(90, 25)
        Me.Accept.Text = "Create"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Location = New System.Drawing.Point(338, 298)
        Me.Cancel.Size = New System.Drawing.Size(90, 25)
        Me.Cancel.Text = "Close"
        Me.Cancel.UseVisualStyleBackColor = True
        Me.OfsGrd.Columns.Add(Me.OfsHor)
        Me.OfsGrd.Columns.Add(Me.OfsVer)
        Me.OfsGrd.Columns.Add(Me.OfsHan)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.Accept)
        Me.Controls.Add(Me.ShoHlp)
        Me.Controls.Add(Me.OfsGrd)
        Me.Controls.Add(Me.OfsDir)
        Me.Controls.Add(Me.DirLab)
        Me.Controls.Add(Me.BasRes)
        Me.Controls.Add(Me.BasSel)
        '
        'FigLinkOffsets
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(436, 332)
        Me.CancelButton = Me.Cancel
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.Name = "FigLinkOffsets"
        Me.Text = "Figure Linked Offsets"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents BasSel As System.Windows.Forms.Button
    Friend BasRes As System.Windows.Forms.Label
    Friend DirLab As System.Windows.Forms.Label
    Friend WithEvents OfsDir As System.Windows.Forms.ComboBox
    Friend WithEvents OfsGrd As System.Windows.Forms.DataGridView
    Friend OfsHor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend OfsVer As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend OfsHan As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
End Class
