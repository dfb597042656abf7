<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AliDetReport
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
        Me.AliLst = New System.Windows.Forms.ListBox()
        Me.AliLstLbl = New System.Windows.Forms.Label()
        Me.RepHdr = New System.Windows.Forms.TextBox()
        Me.RepGrd = New System.Windows.Forms.DataGridView()
        Me.ExpFil = New System.Windows.Forms.TextBox()
        Me.ExpFilLbl = New System.Windows.Forms.Label()
        Me.BtnLyo = New System.Windows.Forms.FlowLayoutPanel()
        Me.LstExp = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 5
        '
        'AliLst
        '
        Me.AliLstLbl.Name = "AliLstLbl"
        Me.AliLstLbl.Text = "Alignments"
        Me.AliLstLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AliLst.Name = "AliLst"
        Me.AliLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.AliLstLbl, 0, 0)
        Me.FrmLyo.Controls.Add(Me.AliLst, 0, 1)
        Me.FrmLyo.SetRowSpan(Me.AliLst, 2)
        '
        'RepHdr
        '
        Me.RepHdr.Name = "RepHdr"
        Me.RepHdr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RepHdr.Multiline = True
        Me.RepHdr.ReadOnly = True
        Me.RepHdr.Height = 70
        Me.FrmLyo.Controls.Add(Me.RepHdr, 1, 0)
        Me.FrmLyo.SetRowSpan(Me.RepHdr, 2)
        '
        'RepGrd
        '
        Me.RepGrd.Name = "RepGrd"
        Me.RepGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RepGrd.AllowUserToAddRows = False
        Me.RepGrd.ReadOnly = True
        Me.RepGrd.Height = 300
        Me.FrmLyo.Controls.Add(Me.RepGrd, 1, 2)
        '
        'ExpFil
        '
        Me.ExpFilLbl.Name = "ExpFilLbl"
        Me.ExpFilLbl.Text = "Export File"
        Me.ExpFilLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExpFil.Name = "ExpFil"
        Me.ExpFil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.ExpFilLbl, 0, 3)
        Me.FrmLyo.Controls.Add(Me.ExpFil, 1, 3)
        '
        'BtnLyo
        '
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnLyo.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.BtnLyo.AutoSize = True
        Me.LstExp.Name = "LstExp"
        Me.LstExp.Text = "Export"
        Me.LstExp.UseVisualStyleBackColor = True
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Text = "Close"
        Me.Cancel.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.Cancel)
        Me.BtnLyo.Controls.Add(Me.ShoHlp)
        Me.BtnLyo.Controls.Add(Me.LstExp)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 4)
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        '
        'AliDetReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(760, 480)
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "AliDetReport"
        Me.CancelButton = Me.Cancel
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Alignment Details"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents AliLst As System.Windows.Forms.ListBox
    Friend WithEvents AliLstLbl As System.Windows.Forms.Label
    Friend WithEvents RepHdr As System.Windows.Forms.TextBox
    Friend WithEvents RepGrd As System.Windows.Forms.DataGridView
    Friend WithEvents ExpFil As System.Windows.Forms.TextBox
    Friend WithEvents ExpFilLbl As System.Windows.Forms.Label
    Friend WithEvents BtnLyo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents LstExp As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
End Class
