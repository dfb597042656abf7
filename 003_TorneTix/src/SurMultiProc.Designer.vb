<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SurMultiProc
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SurLbl = New System.Windows.Forms.Label()
        Me.SurLst = New System.Windows.Forms.CheckedListBox()
        Me.OpeLbl = New System.Windows.Forms.Label()
        Me.OpeLst = New System.Windows.Forms.ComboBox()
        Me.IntLbl = New System.Windows.Forms.Label()
        Me.GrdInt = New System.Windows.Forms.NumericUpDown()
        Me.NamLbl = New System.Windows.Forms.Label()
        Me.NewNam = New System.Windows.Forms.TextBox()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        CType(Me.GrdInt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SurLbl
        '
        Me.SurLbl.Location = New System.Drawing.Point(12, 12)
        Me.SurLbl.Name = "SurLbl"
        Me.SurLbl.Size = New System.Drawing.Size(80, 18)
        Me.SurLbl.TabIndex = 0
        Me.SurLbl.Text = "Surfaces:"
        '
        'SurLst
        '
        Me.SurLst.Location = New System.Drawing.Point(12, 32)
        Me.SurLst.Name = "SurLst"
        Me.SurLst.Size = New System.Drawing.Size(296, 100)
        Me.SurLst.TabIndex = 1
        Me.SurLst.CheckOnClick = True
        '
        'OpeLbl
        '
        Me.OpeLbl.Location = New System.Drawing.Point(12, 145)
        Me.OpeLbl.Name = "OpeLbl"
        Me.OpeLbl.Size = New System.Drawing.Size(80, 18)
        Me.OpeLbl.TabIndex = 2
        Me.OpeLbl.Text = "Operation:"
        '
        'OpeLst
        '
        Me.OpeLst.Location = New System.Drawing.Point(96, 142)
        Me.OpeLst.Name = "OpeLst"
        Me.OpeLst.Size = New System.Drawing.Size(212, 21)
        Me.OpeLst.TabIndex = 3
        Me.OpeLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OpeLst.Items.AddRange(New Object() {"Highest", "Lowest", "Average", "Difference"})
        '
        'IntLbl
        '
        Me.IntLbl.Location = New System.Drawing.Point(12, 175)
        Me.IntLbl.Name = "IntLbl"
        Me.IntLbl.Size = New System.Drawing.Size(80, 18)
        Me.IntLbl.TabIndex = 4
        Me.IntLbl.Text = "Interval:"
        '
        'GrdInt
        '
        Me.GrdInt.Location = New System.Drawing.Point(96, 172)
        Me.GrdInt.Name = "GrdInt"
        Me.GrdInt.Size = New System.Drawing.Size(120, 20)
        Me.GrdInt.TabIndex = 5
        Me.GrdInt.DecimalPlaces = 3
        Me.GrdInt.Minimum = New Decimal(0)
        Me.GrdInt.Maximum = New Decimal(100000)
        Me.GrdInt.Value = New Decimal(10)
        '
        'NamLbl
        '
        Me.NamLbl.Location = New System.Drawing.Point(12, 205)
        Me.NamLbl.Name = "NamLbl"
        Me.NamLbl.Size = New System.Drawing.Size(80, 18)
        Me.NamLbl.TabIndex = 6
        Me.NamLbl.Text = "New Surface:"
        '
        'NewNam
        '
        Me.NewNam.Location = New System.Drawing.Point(96, 202)
        Me.NewNam.Name = "NewNam"
        Me.NewNam.Size = New System.Drawing.Size(212, 20)
        Me.NewNam.TabIndex = 7
        Me.NewNam.Text = ""
        '
        'ShoHlp
        '
        Me.ShoHlp.Location = New System.Drawing.Point(12, 238)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(75, 24)
        Me.ShoHlp.TabIndex = 8
        Me.ShoHlp.Text = "Help ..."
        '
        'Accept
        '
        Me.Accept.Location = New System.Drawing.Point(152, 238)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(75, 24)
        Me.Accept.TabIndex = 9
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Location = New System.Drawing.Point(233, 238)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(75, 24)
        Me.Cancel.TabIndex = 10
        Me.Cancel.Text = "Cancel"
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'SurMultiProc
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(320, 274)
        Me.Controls.Add(Me.SurLbl)
        Me.Controls.Add(Me.SurLst)
        Me.Controls.Add(Me.OpeLbl)
        Me.Controls.Add(Me.OpeLst)
        Me.Controls.Add(Me.IntLbl)
        Me.Controls.Add(Me.GrdInt)
        Me.Controls.Add(Me.NamLbl)
        Me.Controls.Add(Me.NewNam)
        Me.Controls.Add(Me.ShoHlp)
        Me.Controls.Add(Me.Accept)
        Me.Controls.Add(Me.Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SurMultiProc"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Multi-Surface Processing"
        CType(Me.GrdInt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SurLbl As System.Windows.Forms.Label
    Friend WithEvents SurLst As System.Windows.Forms.CheckedListBox
    Friend WithEvents OpeLbl As System.Windows.Forms.Label
    Friend WithEvents OpeLst As System.Windows.Forms.ComboBox
    Friend WithEvents IntLbl As System.Windows.Forms.Label
    Friend WithEvents GrdInt As System.Windows.Forms.NumericUpDown
    Friend WithEvents NamLbl As System.Windows.Forms.Label
    Friend WithEvents NewNam As System.Windows.Forms.TextBox
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
End Class
