<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DrwSlopeLines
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
    Me.SelTop = New System.Windows.Forms.Button()
    Me.TopLab = New System.Windows.Forms.Label()
    Me.SelBot = New System.Windows.Forms.Button()
    Me.BotLab = New System.Windows.Forms.Label()
    Me.IntLbl = New System.Windows.Forms.Label()
    Me.SlpInt = New System.Windows.Forms.NumericUpDown()
    Me.RatLbl = New System.Windows.Forms.Label()
    Me.ShoRat = New System.Windows.Forms.NumericUpDown()
    Me.LayLbl = New System.Windows.Forms.Label()
    Me.LayNam = New System.Windows.Forms.ComboBox()
    Me.ShoHlp = New System.Windows.Forms.Button()
    Me.Accept = New System.Windows.Forms.Button()
    Me.Cancel = New System.Windows.Forms.Button()
    CType(Me.SlpInt, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.ShoRat, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'SelTop
    '
    Me.SelTop.Location = New System.Drawing.Point(12, 12)
    Me.SelTop.Name = "SelTop"
    Me.SelTop.Size = New System.Drawing.Size(276, 21)
    Me.SelTop.TabIndex = 1
    Me.SelTop.Text = "Select Top of Slope ..."
    Me.SelTop.UseVisualStyleBackColor = True
    '
    'TopLab
    '
    Me.TopLab.Location = New System.Drawing.Point(12, 40)
    Me.TopLab.Name = "TopLab"
    Me.TopLab.Size = New System.Drawing.Size(276, 21)
    Me.TopLab.TabIndex = 2
    Me.TopLab.AutoSize = True
    Me.TopLab.Text = "No Top Selected"
    '
    'SelBot
    '
    Me.SelBot.Location = New System.Drawing.Point(12, 68)
    Me.SelBot.Name = "SelBot"
    Me.SelBot.Size = New System.Drawing.Size(276, 21)
    Me.SelBot.TabIndex = 3
    Me.SelBot.Text = "Select Bottom of Slope ..."
    Me.SelBot.UseVisualStyleBackColor = True
    '
    'BotLab
    '
    Me.BotLab.Location = New System.Drawing.Point(12, 96)
    Me.BotLab.Name = "BotLab"
    Me.BotLab.Size = New System.Drawing.Size(276, 21)
    Me.BotLab.TabIndex = 4
    Me.BotLab.AutoSize = True
    Me.BotLab.Text = "No Bottom Selected"
    '
    'IntLbl
    '
    Me.IntLbl.AutoSize = True
    Me.IntLbl.Location = New System.Drawing.Point(12, 128)
    Me.IntLbl.Name = "IntLbl"
    Me.IntLbl.Size = New System.Drawing.Size(110, 13)
    Me.IntLbl.TabIndex = 5
    Me.IntLbl.Text = "Interval:"
    '
    'SlpInt
    '
    Me.SlpInt.Location = New System.Drawing.Point(130, 124)
    Me.SlpInt.Name = "SlpInt"
    Me.SlpInt.Size = New System.Drawing.Size(158, 21)
    Me.SlpInt.TabIndex = 6
    Me.SlpInt.DecimalPlaces = 2
    Me.SlpInt.Increment = New Decimal(New Integer() {1, 0, 0, 0})
    Me.SlpInt.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
    Me.SlpInt.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
    Me.SlpInt.Value = New Decimal(New Integer() {2, 0, 0, 0})
    Me.SlpInt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'RatLbl
    '
    Me.RatLbl.AutoSize = True
    Me.RatLbl.Location = New System.Drawing.Point(12, 156)
    Me.RatLbl.Name = "RatLbl"
    Me.RatLbl.Size = New System.Drawing.Size(110, 13)
    Me.RatLbl.TabIndex = 7
    Me.RatLbl.Text = "Short Line Ratio:"
    '
    'ShoRat
    '
    Me.ShoRat.Location = New System.Drawing.Point(130, 152)
    Me.ShoRat.Name = "ShoRat"
    Me.ShoRat.Size = New System.Drawing.Size(158, 21)
    Me.ShoRat.TabIndex = 8
    Me.ShoRat.DecimalPlaces = 2
    Me.ShoRat.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
    Me.ShoRat.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
    Me.ShoRat.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
    Me.ShoRat.Value = New Decimal(New Integer() {5, 0, 0, 65536})
    Me.ShoRat.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'LayLbl
    '
    Me.LayLbl.AutoSize = True
    Me.LayLbl.Location = New System.Drawing.Point(12, 184)
    Me.LayLbl.Name = "LayLbl"
    Me.LayLbl.Size = New System.Drawing.Size(110, 13)
    Me.LayLbl.TabIndex = 9
    Me.LayLbl.Text = "Layer:"
    '
    'LayNam
    '
    Me.LayNam.Location = New System.Drawing.Point(130, 180)
    Me.LayNam.Name = "LayNam"
    Me.LayNam.Size = New System.Drawing.Size(158, 21)
    Me.LayNam.TabIndex = 10
    Me.LayNam.FormattingEnabled = True
    Me.LayNam.Sorted = True
    '
    'ShoHlp
    '
    Me.ShoHlp.Location = New System.Drawing.Point(12, 214)
    Me.ShoHlp.Name = "ShoHlp"
    Me.ShoHlp.Size = New System.Drawing.Size(75, 23)
    Me.ShoHlp.TabIndex = 11
    Me.ShoHlp.Text = "Help ..."
    Me.ShoHlp.UseVisualStyleBackColor = True
    '
    'Accept
    '
    Me.Accept.Location = New System.Drawing.Point(132, 214)
    Me.Accept.Name = "Accept"
    Me.Accept.Size = New System.Drawing.Size(75, 23)
    Me.Accept.TabIndex = 12
    Me.Accept.Text = "OK"
    Me.Accept.UseVisualStyleBackColor = True
    '
    'Cancel
    '
    Me.Cancel.Location = New System.Drawing.Point(213, 214)
    Me.Cancel.Name = "Cancel"
    Me.Cancel.Size = New System.Drawing.Size(75, 23)
    Me.Cancel.TabIndex = 13
    Me.Cancel.Text = "Cancel"
    Me.Cancel.UseVisualStyleBackColor = True
    '
    'DrwSlopeLines
    '
    Me.AcceptButton = Me.Accept
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.Cancel
    Me.ClientSize = New System.Drawing.Size(300, 249)
    Me.Controls.Add(Me.SelTop)
    Me.Controls.Add(Me.TopLab)
    Me.Controls.Add(Me.SelBot)
    Me.Controls.Add(Me.BotLab)
    Me.Controls.Add(Me.IntLbl)
    Me.Controls.Add(Me.SlpInt)
    Me.Controls.Add(Me.RatLbl)
    Me.Controls.Add(Me.ShoRat)
    Me.Controls.Add(Me.LayLbl)
    Me.Controls.Add(Me.LayNam)
    Me.Controls.Add(Me.ShoHlp)
    Me.Controls.Add(Me.Accept)
    Me.Controls.Add(Me.Cancel)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "DrwSlopeLines"
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Slope Lines"
    CType(Me.SlpInt, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.ShoRat, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

  Friend WithEvents SelTop As System.Windows.Forms.Button
  Friend WithEvents TopLab As System.Windows.Forms.Label
  Friend WithEvents SelBot As System.Windows.Forms.Button
  Friend WithEvents BotLab As System.Windows.Forms.Label
  Friend WithEvents IntLbl As System.Windows.Forms.Label
  Friend WithEvents SlpInt As System.Windows.Forms.NumericUpDown
  Friend WithEvents RatLbl As System.Windows.Forms.Label
  Friend WithEvents ShoRat As System.Windows.Forms.NumericUpDown
  Friend WithEvents LayLbl As System.Windows.Forms.Label
  Friend WithEvents LayNam As System.Windows.Forms.ComboBox
  Friend WithEvents ShoHlp As System.Windows.Forms.Button
  Friend WithEvents Accept As System.Windows.Forms.Button
  Friend WithEvents Cancel As System.Windows.Forms.Button
End Class
