<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FigSubdivide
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
        Me.FigSel = New System.Windows.Forms.Button()
        Me.FigRes = New System.Windows.Forms.Label()
        Me.RefSel = New System.Windows.Forms.Button()
        Me.RefRes = New System.Windows.Forms.Label()
        Me.CntLab = New System.Windows.Forms.Label()
        Me.DivCnt = New System.Windows.Forms.NumericUpDown()
        Me.AreLab = New System.Windows.Forms.Label()
        Me.AreVal = New System.Windows.Forms.Label()
        Me.ResGrd = New System.Windows.Forms.DataGridView()
        Me.ResPrt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ResAre = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'FigSel
        '
        Me.FigSel.Name = "FigSel"
        Me.FigSel.Location = New System.Drawing.Point(8, 8)
        Me.FigSel.Size = New System.Drawing.Size(100, 25)
        Me.FigSel.Text = "Figure..."
        Me.FigSel.UseVisualStyleBackColor = True
        '
        'FigRes
        '
        Me.FigRes.Name = "FigRes"
        Me.FigRes.Location = New System.Drawing.Point(116, 12)
        Me.FigRes.Size = New System.Drawing.Size(250, 20)
        Me.FigRes.Text = "No Figure Selected"
        '
        'RefSel
        '
        Me.RefSel.Name = "RefSel"
        Me.RefSel.Location = New System.Drawing.Point(8, 40)
        Me.RefSel.Size = New System.Drawing.Size(100, 25)
        Me.RefSel.Text = "Reference Line..."
        Me.RefSel.UseVisualStyleBackColor = True
        '
        'RefRes
        '
        Me.RefRes.Name = "RefRes"
        Me.RefRes.Location = New System.Drawing.Point(116, 44)
        Me.RefRes.Size = New System.Drawing.Size(250, 20)
        Me.RefRes.Text = "No Line Selected"
        '
        'CntLab
        '
        Me.CntLab.Name = "CntLab"
        Me.CntLab.Location = New System.Drawing.Point(8, 76)
        Me.CntLab.Size = New System.Drawing.Size(60, 20)
        Me.CntLab.Text = "Parts:"
        '
        'DivCnt
        '
        Me.DivCnt.Name = "DivCnt"
        Me.DivCnt.Location = New System.Drawing.Point(116, 74)
        Me.DivCnt.Size = New System.Drawing.Size(80, 20)
        Me.DivCnt.Minimum = New Decimal(2)
        Me.DivCnt.Maximum = New Decimal(1000)
        Me.DivCnt.Value = New Decimal(2)
        '
        'AreLab
        '
        Me.AreLab.Name = "AreLab"
        Me.AreLab.Location = New System.Drawing.Point(210, 76)
        Me.AreLab.Size = New System.Drawing.Size(80, 20)
        Me.AreLab.Text = "Area Per Part:"
        '
        'AreVal
        '
        Me.AreVal.Name = "AreVal"
        Me.AreVal.Location = New System.Drawing.Point(296, 76)
        Me.AreVal.Size = New System.Drawing.Size(120, 20)
        Me.AreVal.Text = ""
        '
        'ResGrd
        '
        Me.ResGrd.Name = "ResGrd"
        Me.ResGrd.Location = New System.Drawing.Point(8, 104)
        Me.ResGrd.Size = New System.Drawing.Size(408, 200)
        Me.ResGrd.AllowUserToAddRows = False
        Me.ResGrd.AllowUserToDeleteRows = False
        Me.ResGrd.ReadOnly = True
        Me.ResGrd.RowHeadersVisible = False
        Me.ResGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        '
        'ResPrt
        '
        Me.ResPrt.Name = "ResPrt"
        Me.ResPrt.HeaderText = "Part"
        '
        'ResAre
        '
        Me.ResAre.Name = "ResAre"
        Me.ResAre.HeaderText = "Area"
        '
        'ShoHlp
        '
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Location = New System.Drawing.Point(8, 312)
        Me.ShoHlp.Size = New System.Drawing.Size(90, 25)
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'Accept
        '
        Me.Accept.Name = "Accept"
        Me.Accept.Location = New System.Drawing.Point(230, 312)
        Me.Accept.Size = New System.Drawing.Size(90, 25)
        Me.Accept.Text = "Subdivide"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Location = New System.Drawing.Point(326, 312)
        Me.Cancel.Size = New System.Drawing.Size(90, 25)
        Me.Cancel.Text = "Close"
        Me.Cancel.UseVisualStyleBackColor = True
        Me.ResGrd.Columns.Add(Me.ResPrt)
        Me.ResGrd.Columns.Add(Me.ResAre)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.Accept)
        Me.Controls.Add(Me.ShoHlp)
        Me.Controls.Add(Me.ResGrd)
        Me.Controls.Add(Me.AreVal)
        Me.Controls.Add(Me.AreLab)
        Me.Controls.Add(Me.DivCnt)
        Me.Controls.Add(Me.CntLab)
        Me.Controls.Add(Me.RefRes)
        Me.Controls.Add(Me.RefSel)
        Me.Controls.Add(Me.FigRes)
        Me.Controls.Add(Me.FigSel)
        '
        'FigSubdivide
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 346)
        Me.CancelButton = Me.Cancel
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.Name = "FigSubdivide"
        Me.Text = "Figure Subdivide"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents FigSel As System.Windows.Forms.Button
    Friend FigRes As System.Windows.Forms.Label
    Friend WithEvents RefSel As System.Windows.Forms.Button
    Friend RefRes As System.Windows.Forms.Label
    Friend CntLab As System.Windows.Forms.Label
    Friend WithEvents DivCnt As System.Windows.Forms.NumericUpDown
    Friend AreLab As System.Windows.Forms.Label
    Friend AreVal As System.Windows.Forms.Label
    Friend WithEvents ResGrd As System.Windows.Forms.DataGridView
    Friend ResPrt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend ResAre As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
End Class
