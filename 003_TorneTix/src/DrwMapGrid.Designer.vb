<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DrwMapGrid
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
    Me.SelWin = New System.Windows.Forms.Button()
    Me.SelLab = New System.Windows.Forms.Label()
    Me.IntLbl = New System.Windows.Forms.Label()
    Me.GrdInt = New System.Windows.Forms.NumericUpDown()
    Me.TypLbl = New System.Windows.Forms.Label()
    Me.GrdTyp = New System.Windows.Forms.ComboBox()
    Me.TicLbl = New System.Windows.Forms.Label()
    Me.TicSiz = New System.Windows.Forms.NumericUpDown()
    Me.LabGrd = New System.Windows.Forms.CheckBox()
    Me.HgtLbl = New System.Windows.Forms.Label()
    Me.TxtHgt = New System.Windows.Forms.NumericUpDown()
    Me.LayLbl = New System.Windows.Forms.Label()
    Me.LayNam = New System.Windows.Forms.ComboBox()
    Me.ShoHlp = New System.Windows.Forms.Button()
    Me.Accept = New System.Windows.Forms.Button()
    Me.Cancel = New System.Windows.Forms.Button()
    CType(Me.GrdInt, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.TicSiz, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.TxtHgt, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'SelWin
    '
    Me.SelWin.Location = New System.Drawing.Point(12, 12)
    Me.SelWin.Name = "SelWin"
    Me.SelWin.Size = New System.Drawing.Size(276, 21)
    Me.SelWin.TabIndex = 1
    Me.SelWin.Text = "Select Window ..."
    Me.SelWin.UseVisualStyleBackColor = True
    '
    'SelLab
    '
    Me.SelLab.Location = New System.Drawing.Point(12, 40)
    Me.SelLab.Name = "SelLab"
    Me.SelLab.Size = New System.Drawing.Size(276, 21)
    Me.SelLab.TabIndex = 2
    Me.SelLab.AutoSize = True
    Me.SelLab.Text = "No Window Selected"
    '
    'IntLbl
    '
    Me.IntLbl.AutoSize = True
    Me.IntLbl.Location = New System.Drawing.Point(12, 72)
    Me.IntLbl.Name = "IntLbl"
    Me.IntLbl.Size = New System.Drawing.Size(110, 13)
    Me.IntLbl.TabIndex = 3
    Me.IntLbl.Text = "Grid Interval:"
    '
    'GrdInt
    '
    Me.GrdInt.Location = New System.Drawing.Point(130, 68)
    Me.GrdInt.Name = "GrdInt"
    Me.GrdInt.Size = New System.Drawing.Size(158, 21)
    Me.GrdInt.TabIndex = 4
    Me.GrdInt.DecimalPlaces = 2
    Me.GrdInt.Increment = New Decimal(New Integer() {10, 0, 0, 0})
    Me.GrdInt.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
    Me.GrdInt.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
    Me.GrdInt.Value = New Decimal(New Integer() {100, 0, 0, 0})
    Me.GrdInt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'TypLbl
    '
    Me.TypLbl.AutoSize = True
    Me.TypLbl.Location = New System.Drawing.Point(12, 100)
    Me.TypLbl.Name = "TypLbl"
    Me.TypLbl.Size = New System.Drawing.Size(110, 13)
    Me.TypLbl.TabIndex = 5
    Me.TypLbl.Text = "Grid Type:"
    '
    'GrdTyp
    '
    Me.GrdTyp.Location = New System.Drawing.Point(130, 96)
    Me.GrdTyp.Name = "GrdTyp"
    Me.GrdTyp.Size = New System.Drawing.Size(158, 21)
    Me.GrdTyp.TabIndex = 6
    Me.GrdTyp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.GrdTyp.FormattingEnabled = True
    Me.GrdTyp.Items.AddRange(New Object() {"Lines", "Crosses"})
    '
    'TicLbl
    '
    Me.TicLbl.AutoSize = True
    Me.TicLbl.Location = New System.Drawing.Point(12, 128)
    Me.TicLbl.Name = "TicLbl"
    Me.TicLbl.Size = New System.Drawing.Size(110, 13)
    Me.TicLbl.TabIndex = 7
    Me.TicLbl.Text = "Cross Size:"
    '
    'TicSiz
    '
    Me.TicSiz.Location = New System.Drawing.Point(130, 124)
    Me.TicSiz.Name = "TicSiz"
    Me.TicSiz.Size = New System.Drawing.Size(158, 21)
    Me.TicSiz.TabIndex = 8
    Me.TicSiz.DecimalPlaces = 2
    Me.TicSiz.Increment = New Decimal(New Integer() {1, 0, 0, 0})
    Me.TicSiz.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
    Me.TicSiz.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
    Me.TicSiz.Value = New Decimal(New Integer() {10, 0, 0, 0})
    Me.TicSiz.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'LabGrd
    '
    Me.LabGrd.Location = New System.Drawing.Point(12, 152)
    Me.LabGrd.Name = "LabGrd"
    Me.LabGrd.Size = New System.Drawing.Size(276, 21)
    Me.LabGrd.TabIndex = 9
    Me.LabGrd.Checked = True
    Me.LabGrd.CheckState = System.Windows.Forms.CheckState.Checked
    Me.LabGrd.Text = "Label Coordinates"
    Me.LabGrd.UseVisualStyleBackColor = True
    '
    'HgtLbl
    '
    Me.HgtLbl.AutoSize = True
    Me.HgtLbl.Location = New System.Drawing.Point(12, 184)
    Me.HgtLbl.Name = "HgtLbl"
    Me.HgtLbl.Size = New System.Drawing.Size(110, 13)
    Me.HgtLbl.TabIndex = 10
    Me.HgtLbl.Text = "Text Height:"
    '
    'TxtHgt
    '
    Me.TxtHgt.Location = New System.Drawing.Point(130, 180)
    Me.TxtHgt.Name = "TxtHgt"
    Me.TxtHgt.Size = New System.Drawing.Size(158, 21)
    Me.TxtHgt.TabIndex = 11
    Me.TxtHgt.DecimalPlaces = 2
    Me.TxtHgt.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
    Me.TxtHgt.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
    Me.TxtHgt.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
    Me.TxtHgt.Value = New Decimal(New Integer() {25, 0, 0, 65536})
    Me.TxtHgt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'LayLbl
    '
    Me.LayLbl.AutoSize = True
    Me.LayLbl.Location = New System.Drawing.Point(12, 212)
    Me.LayLbl.Name = "LayLbl"
    Me.LayLbl.Size = New System.Drawing.Size(110, 13)
    Me.LayLbl.TabIndex = 12
    Me.LayLbl.Text = "Layer:"
    '
    'LayNam
    '
    Me.LayNam.Location = New System.Drawing.Point(130, 208)
    Me.LayNam.Name = "LayNam"
    Me.LayNam.Size = New System.Drawing.Size(158, 21)
    Me.LayNam.TabIndex = 13
    Me.LayNam.FormattingEnabled = True
    Me.LayNam.Sorted = True
    '
    'ShoHlp
    '
    Me.ShoHlp.Location = New System.Drawing.Point(12, 242)
    Me.ShoHlp.Name = "ShoHlp"
    Me.ShoHlp.Size = New System.Drawing.Size(75, 23)
    Me.ShoHlp.TabIndex = 14
    Me.ShoHlp.Text = "Help ..."
    Me.ShoHlp.UseVisualStyleBackColor = True
    '
    'Accept
    '
    Me.Accept.Location = New System.Drawing.Point(132, 242)
    Me.Accept.Name = "Accept"
    Me.Accept.Size = New System.Drawing.Size(75, 23)
    Me.Accept.TabIndex = 15
    Me.Accept.Text = "OK"
    Me.Accept.UseVisualStyleBackColor = True
    '
    'Cancel
    '
    Me.Cancel.Location = New System.Drawing.Point(213, 242)
    Me.Cancel.Name = "Cancel"
    Me.Cancel.Size = New System.Drawing.Size(75, 23)
    Me.Cancel.TabIndex = 16
    Me.Cancel.Text = "Cancel"
    Me.Cancel.UseVisualStyleBackColor = True
    '
    'DrwMapGrid
    '
    Me.AcceptButton = Me.Accept
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.Cancel
    Me.ClientSize = New System.Drawing.Size(300, 277)
    Me.Controls.Add(Me.SelWin)
    Me.Controls.Add(Me.SelLab)
    Me.Controls.Add(Me.IntLbl)
    Me.Controls.Add(Me.GrdInt)
    Me.Controls.Add(Me.TypLbl)
    Me.Controls.Add(Me.GrdTyp)
    Me.Controls.Add(Me.TicLbl)
    Me.Controls.Add(Me.TicSiz)
    Me.Controls.Add(Me.LabGrd)
    Me.Controls.Add(Me.HgtLbl)
    Me.Controls.Add(Me.TxtHgt)
    Me.Controls.Add(Me.LayLbl)
    Me.Controls.Add(Me.LayNam)
    Me.Controls.Add(Me.ShoHlp)
    Me.Controls.Add(Me.Accept)
    Me.Controls.Add(Me.Cancel)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "DrwMapGrid"
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Map Grid"
    CType(Me.GrdInt, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.TicSiz, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.TxtHgt, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

  Friend WithEvents SelWin As System.Windows.Forms.Button
  Friend WithEvents SelLab As System.Windows.Forms.Label
  Friend WithEvents IntLbl As System.Windows.Forms.Label
  Friend WithEvents GrdInt As System.Windows.Forms.NumericUpDown
  Friend WithEvents TypLbl As System.Windows.Forms.Label
  Friend WithEvents GrdTyp As System.Windows.Forms.ComboBox
  Friend WithEvents TicLbl As System.Windows.Forms.Label
  Friend WithEvents TicSiz As System.Windows.Forms.NumericUpDown
  Friend WithEvents LabGrd As System.Windows.Forms.CheckBox
  Friend WithEvents HgtLbl As System.Windows.Forms.Label
  Friend WithEvents TxtHgt As System.Windows.Forms.NumericUpDown
  Friend WithEvents LayLbl As System.Windows.Forms.Label
  Friend WithEvents LayNam As System.Windows.Forms.ComboBox
  Friend WithEvents ShoHlp As System.Windows.Forms.Button
  Friend WithEvents Accept As System.Windows.Forms.Button
  Friend WithEvents Cancel As System.Windows.Forms.Button
End Class
