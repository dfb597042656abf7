<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SurTinRecon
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
        Me.ObjSel = New System.Windows.Forms.Button()
        Me.ObjRes = New System.Windows.Forms.Label()
        Me.IgnZer = New System.Windows.Forms.CheckBox()
        Me.DesLbl = New System.Windows.Forms.Label()
        Me.TinDes = New System.Windows.Forms.TextBox()
        Me.TarLbl = New System.Windows.Forms.Label()
        Me.TarFil = New System.Windows.Forms.TextBox()
        Me.TarSel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ObjSel
        '
        Me.ObjSel.Location = New System.Drawing.Point(12, 12)
        Me.ObjSel.Name = "ObjSel"
        Me.ObjSel.Size = New System.Drawing.Size(120, 24)
        Me.ObjSel.TabIndex = 0
        Me.ObjSel.Text = "Select Objects <"
        '
        'ObjRes
        '
        Me.ObjRes.Location = New System.Drawing.Point(140, 17)
        Me.ObjRes.Name = "ObjRes"
        Me.ObjRes.Size = New System.Drawing.Size(170, 18)
        Me.ObjRes.TabIndex = 1
        Me.ObjRes.Text = "(0) Objects"
        '
        'IgnZer
        '
        Me.IgnZer.Location = New System.Drawing.Point(12, 44)
        Me.IgnZer.Name = "IgnZer"
        Me.IgnZer.Size = New System.Drawing.Size(200, 20)
        Me.IgnZer.TabIndex = 2
        Me.IgnZer.Text = "Ignore Zero Elevations"
        '
        'DesLbl
        '
        Me.DesLbl.Location = New System.Drawing.Point(12, 74)
        Me.DesLbl.Name = "DesLbl"
        Me.DesLbl.Size = New System.Drawing.Size(80, 18)
        Me.DesLbl.TabIndex = 3
        Me.DesLbl.Text = "Description:"
        '
        'TinDes
        '
        Me.TinDes.Location = New System.Drawing.Point(96, 71)
        Me.TinDes.Name = "TinDes"
        Me.TinDes.Size = New System.Drawing.Size(212, 20)
        Me.TinDes.TabIndex = 4
        Me.TinDes.Text = ""
        '
        'TarLbl
        '
        Me.TarLbl.Location = New System.Drawing.Point(12, 104)
        Me.TarLbl.Name = "TarLbl"
        Me.TarLbl.Size = New System.Drawing.Size(80, 18)
        Me.TarLbl.TabIndex = 5
        Me.TarLbl.Text = "Target File:"
        '
        'TarFil
        '
        Me.TarFil.Location = New System.Drawing.Point(96, 101)
        Me.TarFil.Name = "TarFil"
        Me.TarFil.Size = New System.Drawing.Size(180, 20)
        Me.TarFil.TabIndex = 6
        Me.TarFil.Text = ""
        Me.TarFil.ReadOnly = True
        '
        'TarSel
        '
        Me.TarSel.Location = New System.Drawing.Point(282, 100)
        Me.TarSel.Name = "TarSel"
        Me.TarSel.Size = New System.Drawing.Size(26, 22)
        Me.TarSel.TabIndex = 7
        Me.TarSel.Text = "..."
        '
        'ShoHlp
        '
        Me.ShoHlp.Location = New System.Drawing.Point(12, 136)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(75, 24)
        Me.ShoHlp.TabIndex = 8
        Me.ShoHlp.Text = "Help ..."
        '
        'Accept
        '
        Me.Accept.Location = New System.Drawing.Point(152, 136)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(75, 24)
        Me.Accept.TabIndex = 9
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Location = New System.Drawing.Point(233, 136)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(75, 24)
        Me.Cancel.TabIndex = 10
        Me.Cancel.Text = "Cancel"
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'SurTinRecon
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(320, 172)
        Me.Controls.Add(Me.ObjSel)
        Me.Controls.Add(Me.ObjRes)
        Me.Controls.Add(Me.IgnZer)
        Me.Controls.Add(Me.DesLbl)
        Me.Controls.Add(Me.TinDes)
        Me.Controls.Add(Me.TarLbl)
        Me.Controls.Add(Me.TarFil)
        Me.Controls.Add(Me.TarSel)
        Me.Controls.Add(Me.ShoHlp)
        Me.Controls.Add(Me.Accept)
        Me.Controls.Add(Me.Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SurTinRecon"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TIN Reconstruction"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ObjSel As System.Windows.Forms.Button
    Friend WithEvents ObjRes As System.Windows.Forms.Label
    Friend WithEvents IgnZer As System.Windows.Forms.CheckBox
    Friend WithEvents DesLbl As System.Windows.Forms.Label
    Friend WithEvents TinDes As System.Windows.Forms.TextBox
    Friend WithEvents TarLbl As System.Windows.Forms.Label
    Friend WithEvents TarFil As System.Windows.Forms.TextBox
    Friend WithEvents TarSel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
End Class
