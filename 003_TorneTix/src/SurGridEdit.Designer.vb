<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SurGridEdit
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
        Me.SrcLbl = New System.Windows.Forms.Label()
        Me.SrcFil = New System.Windows.Forms.TextBox()
        Me.SrcSel = New System.Windows.Forms.Button()
        Me.GrdInf = New System.Windows.Forms.Label()
        Me.AreSel = New System.Windows.Forms.Button()
        Me.AreRes = New System.Windows.Forms.Label()
        Me.OpeLbl = New System.Windows.Forms.Label()
        Me.OpeLst = New System.Windows.Forms.ComboBox()
        Me.ValLbl = New System.Windows.Forms.Label()
        Me.OpeVal = New System.Windows.Forms.NumericUpDown()
        Me.TarLbl = New System.Windows.Forms.Label()
        Me.TarFil = New System.Windows.Forms.TextBox()
        Me.TarSel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        CType(Me.OpeVal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SrcLbl
        '
        Me.SrcLbl.Location = New System.Drawing.Point(12, 15)
        Me.SrcLbl.Name = "SrcLbl"
        Me.SrcLbl.Size = New System.Drawing.Size(80, 18)
        Me.SrcLbl.TabIndex = 0
        Me.SrcLbl.Text = "Source Grid:"
        '
        'SrcFil
        '
        Me.SrcFil.Location = New System.Drawing.Point(96, 12)
        Me.SrcFil.Name = "SrcFil"
        Me.SrcFil.Size = New System.Drawing.Size(180, 20)
        Me.SrcFil.TabIndex = 1
        Me.SrcFil.Text = ""
        Me.SrcFil.ReadOnly = True
        '
        'SrcSel
        '
        Me.SrcSel.Location = New System.Drawing.Point(282, 11)
        Me.SrcSel.Name = "SrcSel"
        Me.SrcSel.Size = New System.Drawing.Size(26, 22)
        Me.SrcSel.TabIndex = 2
        Me.SrcSel.Text = "..."
        '
        'GrdInf
        '
        Me.GrdInf.Location = New System.Drawing.Point(12, 40)
        Me.GrdInf.Name = "GrdInf"
        Me.GrdInf.Size = New System.Drawing.Size(296, 18)
        Me.GrdInf.TabIndex = 3
        Me.GrdInf.Text = ""
        '
        'AreSel
        '
        Me.AreSel.Location = New System.Drawing.Point(12, 64)
        Me.AreSel.Name = "AreSel"
        Me.AreSel.Size = New System.Drawing.Size(120, 24)
        Me.AreSel.TabIndex = 4
        Me.AreSel.Text = "Select Area <"
        '
        'AreRes
        '
        Me.AreRes.Location = New System.Drawing.Point(140, 69)
        Me.AreRes.Name = "AreRes"
        Me.AreRes.Size = New System.Drawing.Size(170, 18)
        Me.AreRes.TabIndex = 5
        Me.AreRes.Text = "Whole Grid"
        '
        'OpeLbl
        '
        Me.OpeLbl.Location = New System.Drawing.Point(12, 100)
        Me.OpeLbl.Name = "OpeLbl"
        Me.OpeLbl.Size = New System.Drawing.Size(80, 18)
        Me.OpeLbl.TabIndex = 6
        Me.OpeLbl.Text = "Operation:"
        '
        'OpeLst
        '
        Me.OpeLst.Location = New System.Drawing.Point(96, 97)
        Me.OpeLst.Name = "OpeLst"
        Me.OpeLst.Size = New System.Drawing.Size(212, 21)
        Me.OpeLst.TabIndex = 7
        Me.OpeLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OpeLst.Items.AddRange(New Object() {"Set Elevation", "Raise/Lower By", "Clear to Null"})
        '
        'ValLbl
        '
        Me.ValLbl.Location = New System.Drawing.Point(12, 130)
        Me.ValLbl.Name = "ValLbl"
        Me.ValLbl.Size = New System.Drawing.Size(80, 18)
        Me.ValLbl.TabIndex = 8
        Me.ValLbl.Text = "Value:"
        '
        'OpeVal
        '
        Me.OpeVal.Location = New System.Drawing.Point(96, 127)
        Me.OpeVal.Name = "OpeVal"
        Me.OpeVal.Size = New System.Drawing.Size(120, 20)
        Me.OpeVal.TabIndex = 9
        Me.OpeVal.DecimalPlaces = 3
        Me.OpeVal.Minimum = New Decimal(-100000)
        Me.OpeVal.Maximum = New Decimal(100000)
        Me.OpeVal.Value = New Decimal(0)
        '
        'TarLbl
        '
        Me.TarLbl.Location = New System.Drawing.Point(12, 160)
        Me.TarLbl.Name = "TarLbl"
        Me.TarLbl.Size = New System.Drawing.Size(80, 18)
        Me.TarLbl.TabIndex = 10
        Me.TarLbl.Text = "Target File:"
        '
        'TarFil
        '
        Me.TarFil.Location = New System.Drawing.Point(96, 157)
        Me.TarFil.Name = "TarFil"
        Me.TarFil.Size = New System.Drawing.Size(180, 20)
        Me.TarFil.TabIndex = 11
        Me.TarFil.Text = ""
        Me.TarFil.ReadOnly = True
        '
        'TarSel
        '
        Me.TarSel.Location = New System.Drawing.Point(282, 156)
        Me.TarSel.Name = "TarSel"
        Me.TarSel.Size = New System.Drawing.Size(26, 22)
        Me.TarSel.TabIndex = 12
        Me.TarSel.Text = "..."
        '
        'ShoHlp
        '
        Me.ShoHlp.Location = New System.Drawing.Point(12, 192)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(75, 24)
        Me.ShoHlp.TabIndex = 13
        Me.ShoHlp.Text = "Help ..."
        '
        'Accept
        '
        Me.Accept.Location = New System.Drawing.Point(152, 192)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(75, 24)
        Me.Accept.TabIndex = 14
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Location = New System.Drawing.Point(233, 192)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(75, 24)
        Me.Cancel.TabIndex = 15
        Me.Cancel.Text = "Cancel"
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'SurGridEdit
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(320, 228)
        Me.Controls.Add(Me.SrcLbl)
        Me.Controls.Add(Me.SrcFil)
        Me.Controls.Add(Me.SrcSel)
        Me.Controls.Add(Me.GrdInf)
        Me.Controls.Add(Me.AreSel)
        Me.Controls.Add(Me.AreRes)
        Me.Controls.Add(Me.OpeLbl)
        Me.Controls.Add(Me.OpeLst)
        Me.Controls.Add(Me.ValLbl)
        Me.Controls.Add(Me.OpeVal)
        Me.Controls.Add(Me.TarLbl)
        Me.Controls.Add(Me.TarFil)
        Me.Controls.Add(Me.TarSel)
        Me.Controls.Add(Me.ShoHlp)
        Me.Controls.Add(Me.Accept)
        Me.Controls.Add(Me.Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SurGridEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Grid Surface Edit"
        CType(Me.OpeVal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SrcLbl As System.Windows.Forms.Label
    Friend WithEvents SrcFil As System.Windows.Forms.TextBox
    Friend WithEvents SrcSel As System.Windows.Forms.Button
    Friend WithEvents GrdInf As System.Windows.Forms.Label
    Friend WithEvents AreSel As System.Windows.Forms.Button
    Friend WithEvents AreRes As System.Windows.Forms.Label
    Friend WithEvents OpeLbl As System.Windows.Forms.Label
    Friend WithEvents OpeLst As System.Windows.Forms.ComboBox
    Friend WithEvents ValLbl As System.Windows.Forms.Label
    Friend WithEvents OpeVal As System.Windows.Forms.NumericUpDown
    Friend WithEvents TarLbl As System.Windows.Forms.Label
    Friend WithEvents TarFil As System.Windows.Forms.TextBox
    Friend WithEvents TarSel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
End Class
