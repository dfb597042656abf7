<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SurMakeSolid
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
        Me.SurLst = New System.Windows.Forms.ComboBox()
        Me.BotElv = New System.Windows.Forms.RadioButton()
        Me.BotDep = New System.Windows.Forms.RadioButton()
        Me.ValLbl = New System.Windows.Forms.Label()
        Me.BotVal = New System.Windows.Forms.NumericUpDown()
        Me.LayLbl = New System.Windows.Forms.Label()
        Me.LayNam = New System.Windows.Forms.ComboBox()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        CType(Me.BotVal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SurLbl
        '
        Me.SurLbl.Location = New System.Drawing.Point(12, 15)
        Me.SurLbl.Name = "SurLbl"
        Me.SurLbl.Size = New System.Drawing.Size(80, 18)
        Me.SurLbl.TabIndex = 0
        Me.SurLbl.Text = "Surface:"
        '
        'SurLst
        '
        Me.SurLst.Location = New System.Drawing.Point(96, 12)
        Me.SurLst.Name = "SurLst"
        Me.SurLst.Size = New System.Drawing.Size(212, 21)
        Me.SurLst.TabIndex = 1
        Me.SurLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'BotElv
        '
        Me.BotElv.Location = New System.Drawing.Point(12, 44)
        Me.BotElv.Name = "BotElv"
        Me.BotElv.Size = New System.Drawing.Size(140, 20)
        Me.BotElv.TabIndex = 2
        Me.BotElv.Text = "Fixed Elevation"
        Me.BotElv.Checked = True
        '
        'BotDep
        '
        Me.BotDep.Location = New System.Drawing.Point(160, 44)
        Me.BotDep.Name = "BotDep"
        Me.BotDep.Size = New System.Drawing.Size(148, 20)
        Me.BotDep.TabIndex = 3
        Me.BotDep.Text = "Depth Below Surface"
        '
        'ValLbl
        '
        Me.ValLbl.Location = New System.Drawing.Point(12, 75)
        Me.ValLbl.Name = "ValLbl"
        Me.ValLbl.Size = New System.Drawing.Size(80, 18)
        Me.ValLbl.TabIndex = 4
        Me.ValLbl.Text = "Value:"
        '
        'BotVal
        '
        Me.BotVal.Location = New System.Drawing.Point(96, 72)
        Me.BotVal.Name = "BotVal"
        Me.BotVal.Size = New System.Drawing.Size(120, 20)
        Me.BotVal.TabIndex = 5
        Me.BotVal.DecimalPlaces = 3
        Me.BotVal.Minimum = New Decimal(-100000)
        Me.BotVal.Maximum = New Decimal(100000)
        Me.BotVal.Value = New Decimal(0)
        '
        'LayLbl
        '
        Me.LayLbl.Location = New System.Drawing.Point(12, 105)
        Me.LayLbl.Name = "LayLbl"
        Me.LayLbl.Size = New System.Drawing.Size(80, 18)
        Me.LayLbl.TabIndex = 6
        Me.LayLbl.Text = "Layer:"
        '
        'LayNam
        '
        Me.LayNam.Location = New System.Drawing.Point(96, 102)
        Me.LayNam.Name = "LayNam"
        Me.LayNam.Size = New System.Drawing.Size(212, 21)
        Me.LayNam.TabIndex = 7
        '
        'ShoHlp
        '
        Me.ShoHlp.Location = New System.Drawing.Point(12, 140)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(75, 24)
        Me.ShoHlp.TabIndex = 8
        Me.ShoHlp.Text = "Help ..."
        '
        'Accept
        '
        Me.Accept.Location = New System.Drawing.Point(152, 140)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(75, 24)
        Me.Accept.TabIndex = 9
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Location = New System.Drawing.Point(233, 140)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(75, 24)
        Me.Cancel.TabIndex = 10
        Me.Cancel.Text = "Cancel"
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'SurMakeSolid
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(320, 176)
        Me.Controls.Add(Me.SurLbl)
        Me.Controls.Add(Me.SurLst)
        Me.Controls.Add(Me.BotElv)
        Me.Controls.Add(Me.BotDep)
        Me.Controls.Add(Me.ValLbl)
        Me.Controls.Add(Me.BotVal)
        Me.Controls.Add(Me.LayLbl)
        Me.Controls.Add(Me.LayNam)
        Me.Controls.Add(Me.ShoHlp)
        Me.Controls.Add(Me.Accept)
        Me.Controls.Add(Me.Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SurMakeSolid"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Make Solid from Surface"
        CType(Me.BotVal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SurLbl As System.Windows.Forms.Label
    Friend WithEvents SurLst As System.Windows.Forms.ComboBox
    Friend WithEvents BotElv As System.Windows.Forms.RadioButton
    Friend WithEvents BotDep As System.Windows.Forms.RadioButton
    Friend WithEvents ValLbl As System.Windows.Forms.Label
    Friend WithEvents BotVal As System.Windows.Forms.NumericUpDown
    Friend WithEvents LayLbl As System.Windows.Forms.Label
    Friend WithEvents LayNam As System.Windows.Forms.ComboBox
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
End Class
