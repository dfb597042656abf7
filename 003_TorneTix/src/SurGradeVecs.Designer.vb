<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SurGradeVecs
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
        Me.IntLbl = New System.Windows.Forms.Label()
        Me.GrdInt = New System.Windows.Forms.NumericUpDown()
        Me.LenLbl = New System.Windows.Forms.Label()
        Me.VecLen = New System.Windows.Forms.NumericUpDown()
        Me.GrdLab = New System.Windows.Forms.CheckBox()
        Me.LayLbl = New System.Windows.Forms.Label()
        Me.LayNam = New System.Windows.Forms.ComboBox()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        CType(Me.GrdInt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VecLen, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'IntLbl
        '
        Me.IntLbl.Location = New System.Drawing.Point(12, 45)
        Me.IntLbl.Name = "IntLbl"
        Me.IntLbl.Size = New System.Drawing.Size(80, 18)
        Me.IntLbl.TabIndex = 2
        Me.IntLbl.Text = "Interval:"
        '
        'GrdInt
        '
        Me.GrdInt.Location = New System.Drawing.Point(96, 42)
        Me.GrdInt.Name = "GrdInt"
        Me.GrdInt.Size = New System.Drawing.Size(120, 20)
        Me.GrdInt.TabIndex = 3
        Me.GrdInt.DecimalPlaces = 3
        Me.GrdInt.Minimum = New Decimal(0)
        Me.GrdInt.Maximum = New Decimal(100000)
        Me.GrdInt.Value = New Decimal(10)
        '
        'LenLbl
        '
        Me.LenLbl.Location = New System.Drawing.Point(12, 75)
        Me.LenLbl.Name = "LenLbl"
        Me.LenLbl.Size = New System.Drawing.Size(80, 18)
        Me.LenLbl.TabIndex = 4
        Me.LenLbl.Text = "Vector Length:"
        '
        'VecLen
        '
        Me.VecLen.Location = New System.Drawing.Point(96, 72)
        Me.VecLen.Name = "VecLen"
        Me.VecLen.Size = New System.Drawing.Size(120, 20)
        Me.VecLen.TabIndex = 5
        Me.VecLen.DecimalPlaces = 3
        Me.VecLen.Minimum = New Decimal(0)
        Me.VecLen.Maximum = New Decimal(100000)
        Me.VecLen.Value = New Decimal(5)
        '
        'GrdLab
        '
        Me.GrdLab.Location = New System.Drawing.Point(12, 102)
        Me.GrdLab.Name = "GrdLab"
        Me.GrdLab.Size = New System.Drawing.Size(200, 20)
        Me.GrdLab.TabIndex = 6
        Me.GrdLab.Text = "Label Grades"
        '
        'LayLbl
        '
        Me.LayLbl.Location = New System.Drawing.Point(12, 132)
        Me.LayLbl.Name = "LayLbl"
        Me.LayLbl.Size = New System.Drawing.Size(80, 18)
        Me.LayLbl.TabIndex = 7
        Me.LayLbl.Text = "Layer:"
        '
        'LayNam
        '
        Me.LayNam.Location = New System.Drawing.Point(96, 129)
        Me.LayNam.Name = "LayNam"
        Me.LayNam.Size = New System.Drawing.Size(212, 21)
        Me.LayNam.TabIndex = 8
        '
        'ShoHlp
        '
        Me.ShoHlp.Location = New System.Drawing.Point(12, 166)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(75, 24)
        Me.ShoHlp.TabIndex = 9
        Me.ShoHlp.Text = "Help ..."
        '
        'Accept
        '
        Me.Accept.Location = New System.Drawing.Point(152, 166)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(75, 24)
        Me.Accept.TabIndex = 10
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Location = New System.Drawing.Point(233, 166)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(75, 24)
        Me.Cancel.TabIndex = 11
        Me.Cancel.Text = "Cancel"
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'SurGradeVecs
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(320, 202)
        Me.Controls.Add(Me.SurLbl)
        Me.Controls.Add(Me.SurLst)
        Me.Controls.Add(Me.IntLbl)
        Me.Controls.Add(Me.GrdInt)
        Me.Controls.Add(Me.LenLbl)
        Me.Controls.Add(Me.VecLen)
        Me.Controls.Add(Me.GrdLab)
        Me.Controls.Add(Me.LayLbl)
        Me.Controls.Add(Me.LayNam)
        Me.Controls.Add(Me.ShoHlp)
        Me.Controls.Add(Me.Accept)
        Me.Controls.Add(Me.Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SurGradeVecs"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Grade Vectors"
        CType(Me.GrdInt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VecLen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SurLbl As System.Windows.Forms.Label
    Friend WithEvents SurLst As System.Windows.Forms.ComboBox
    Friend WithEvents IntLbl As System.Windows.Forms.Label
    Friend WithEvents GrdInt As System.Windows.Forms.NumericUpDown
    Friend WithEvents LenLbl As System.Windows.Forms.Label
    Friend WithEvents VecLen As System.Windows.Forms.NumericUpDown
    Friend WithEvents GrdLab As System.Windows.Forms.CheckBox
    Friend WithEvents LayLbl As System.Windows.Forms.Label
    Friend WithEvents LayNam As System.Windows.Forms.ComboBox
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
End Class
