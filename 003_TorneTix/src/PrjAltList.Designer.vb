<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrjAltList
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PntSel = New System.Windows.Forms.Button()
        Me.LstClr = New System.Windows.Forms.Button()
        Me.ExpFil = New System.Windows.Forms.TextBox()
        Me.ExpFilLbl = New System.Windows.Forms.Label()
        Me.LstExp = New System.Windows.Forms.Button()
        Me.CrdGrd = New System.Windows.Forms.DataGridView()
        Me.CrdGrdLbl = New System.Windows.Forms.Label()
        Me.BtnLyo = New System.Windows.Forms.FlowLayoutPanel()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 6
        '
        'PntSel
        '
        Me.PntSel.Name = "PntSel"
        Me.PntSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PntSel.Text = "Pick Points"
        Me.PntSel.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.PntSel, 1, 0)
        '
        'LstClr
        '
        Me.LstClr.Name = "LstClr"
        Me.LstClr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LstClr.Text = "Clear"
        Me.LstClr.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.LstClr, 1, 1)
        '
        'ExpFil
        '
        Me.ExpFil.Name = "ExpFil"
        Me.ExpFil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExpFilLbl.Name = "ExpFilLbl"
        Me.ExpFilLbl.Text = "Export File"
        Me.ExpFilLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.ExpFilLbl, 0, 2)
        Me.FrmLyo.Controls.Add(Me.ExpFil, 1, 2)
        '
        'LstExp
        '
        Me.LstExp.Name = "LstExp"
        Me.LstExp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LstExp.Text = "Export"
        Me.LstExp.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.LstExp, 1, 3)
        '
        'CrdGrd
        '
        Me.CrdGrd.Name = "CrdGrd"
        Me.CrdGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CrdGrd.AllowUserToAddRows = False
        Me.CrdGrd.ReadOnly = True
        Me.CrdGrd.Height = 200
        Me.CrdGrdLbl.Name = "CrdGrdLbl"
        Me.CrdGrdLbl.Text = "Coordinates"
        Me.CrdGrdLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.CrdGrdLbl, 0, 4)
        Me.FrmLyo.Controls.Add(Me.CrdGrd, 1, 4)
        '
        'BtnLyo
        '
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnLyo.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.BtnLyo.AutoSize = True
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Text = "Close"
        Me.Cancel.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.Cancel)
        Me.BtnLyo.Controls.Add(Me.ShoHlp)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 5)
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        '
        'PrjAltList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 390)
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "PrjAltList"
        Me.CancelButton = Me.Cancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Alternate Coordinate List"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PntSel As System.Windows.Forms.Button
    Friend WithEvents LstClr As System.Windows.Forms.Button
    Friend WithEvents ExpFil As System.Windows.Forms.TextBox
    Friend WithEvents ExpFilLbl As System.Windows.Forms.Label
    Friend WithEvents LstExp As System.Windows.Forms.Button
    Friend WithEvents CrdGrd As System.Windows.Forms.DataGridView
    Friend WithEvents CrdGrdLbl As System.Windows.Forms.Label
    Friend WithEvents BtnLyo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
End Class
