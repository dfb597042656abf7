<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlcIntermediate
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
    Me.LayLbl = New System.Windows.Forms.Label()
    Me.SelLay = New System.Windows.Forms.ComboBox()
    Me.SelPol = New System.Windows.Forms.Button()
    Me.SelLab = New System.Windows.Forms.Label()
    Me.IntLbl = New System.Windows.Forms.Label()
    Me.IdxInt = New System.Windows.Forms.NumericUpDown()
    Me.ShoHlp = New System.Windows.Forms.Button()
    Me.Accept = New System.Windows.Forms.Button()
    Me.Cancel = New System.Windows.Forms.Button()
    CType(Me.IdxInt, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'LayLbl
    '
    Me.LayLbl.AutoSize = True
    Me.LayLbl.Location = New System.Drawing.Point(12, 16)
    Me.LayLbl.Name = "LayLbl"
    Me.LayLbl.Size = New System.Drawing.Size(110, 13)
    Me.LayLbl.TabIndex = 1
    Me.LayLbl.Text = "Layer:"
    '
    'SelLay
    '
    Me.SelLay.Location = New System.Drawing.Point(130, 12)
    Me.SelLay.Name = "SelLay"
    Me.SelLay.Size = New System.Drawing.Size(158, 21)
    Me.SelLay.TabIndex = 2
    Me.SelLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.SelLay.FormattingEnabled = True
    Me.SelLay.Sorted = True
    '
    'SelPol
    '
    Me.SelPol.Location = New System.Drawing.Point(12, 40)
    Me.SelPol.Name = "SelPol"
    Me.SelPol.Size = New System.Drawing.Size(276, 21)
    Me.SelPol.TabIndex = 3
    Me.SelPol.Text = "Select Contours ..."
    Me.SelPol.UseVisualStyleBackColor = True
    '
    'SelLab
    '
    Me.SelLab.Location = New System.Drawing.Point(12, 68)
    Me.SelLab.Name = "SelLab"
    Me.SelLab.Size = New System.Drawing.Size(276, 21)
    Me.SelLab.TabIndex = 4
    Me.SelLab.AutoSize = True
    Me.SelLab.Text = "(0) Objects Selected"
    '
    'IntLbl
    '
    Me.IntLbl.AutoSize = True
    Me.IntLbl.Location = New System.Drawing.Point(12, 100)
    Me.IntLbl.Name = "IntLbl"
    Me.IntLbl.Size = New System.Drawing.Size(110, 13)
    Me.IntLbl.TabIndex = 5
    Me.IntLbl.Text = "Index Interval:"
    '
    'IdxInt
    '
    Me.IdxInt.Location = New System.Drawing.Point(130, 96)
    Me.IdxInt.Name = "IdxInt"
    Me.IdxInt.Size = New System.Drawing.Size(158, 21)
    Me.IdxInt.TabIndex = 6
    Me.IdxInt.DecimalPlaces = 2
    Me.IdxInt.Increment = New Decimal(New Integer() {1, 0, 0, 0})
    Me.IdxInt.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
    Me.IdxInt.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
    Me.IdxInt.Value = New Decimal(New Integer() {10, 0, 0, 0})
    Me.IdxInt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'ShoHlp
    '
    Me.ShoHlp.Location = New System.Drawing.Point(12, 130)
    Me.ShoHlp.Name = "ShoHlp"
    Me.ShoHlp.Size = New System.Drawing.Size(75, 23)
    Me.ShoHlp.TabIndex = 7
    Me.ShoHlp.Text = "Help ..."
    Me.ShoHlp.UseVisualStyleBackColor = True
    '
    'Accept
    '
    Me.Accept.Location = New System.Drawing.Point(132, 130)
    Me.Accept.Name = "Accept"
    Me.Accept.Size = New System.Drawing.Size(75, 23)
    Me.Accept.TabIndex = 8
    Me.Accept.Text = "OK"
    Me.Accept.UseVisualStyleBackColor = True
    '
    'Cancel
    '
    Me.Cancel.Location = New System.Drawing.Point(213, 130)
    Me.Cancel.Name = "Cancel"
    Me.Cancel.Size = New System.Drawing.Size(75, 23)
    Me.Cancel.TabIndex = 9
    Me.Cancel.Text = "Cancel"
    Me.Cancel.UseVisualStyleBackColor = True
    '
    'PlcIntermediate
    '
    Me.AcceptButton = Me.Accept
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.Cancel
    Me.ClientSize = New System.Drawing.Size(300, 165)
    Me.Controls.Add(Me.LayLbl)
    Me.Controls.Add(Me.SelLay)
    Me.Controls.Add(Me.SelPol)
    Me.Controls.Add(Me.SelLab)
    Me.Controls.Add(Me.IntLbl)
    Me.Controls.Add(Me.IdxInt)
    Me.Controls.Add(Me.ShoHlp)
    Me.Controls.Add(Me.Accept)
    Me.Controls.Add(Me.Cancel)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "PlcIntermediate"
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Delete Intermediate Contours"
    CType(Me.IdxInt, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

  Friend WithEvents LayLbl As System.Windows.Forms.Label
  Friend WithEvents SelLay As System.Windows.Forms.ComboBox
  Friend WithEvents SelPol As System.Windows.Forms.Button
  Friend WithEvents SelLab As System.Windows.Forms.Label
  Friend WithEvents IntLbl As System.Windows.Forms.Label
  Friend WithEvents IdxInt As System.Windows.Forms.NumericUpDown
  Friend WithEvents ShoHlp As System.Windows.Forms.Button
  Friend WithEvents Accept As System.Windows.Forms.Button
  Friend WithEvents Cancel As System.Windows.Forms.Button
End Class
