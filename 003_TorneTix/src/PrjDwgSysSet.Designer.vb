<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrjDwgSysSet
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
        Me.SysNam = New System.Windows.Forms.TextBox()
        Me.SysNamLbl = New System.Windows.Forms.Label()
        Me.SrcSel = New System.Windows.Forms.Button()
        Me.SysAli = New System.Windows.Forms.Label()
        Me.SysAliLbl = New System.Windows.Forms.Label()
        Me.SysDes = New System.Windows.Forms.Label()
        Me.SysDesLbl = New System.Windows.Forms.Label()
        Me.SysUni = New System.Windows.Forms.Label()
        Me.SysUniLbl = New System.Windows.Forms.Label()
        Me.BtnLyo = New System.Windows.Forms.FlowLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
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
        'SysNam
        '
        Me.SysNam.Name = "SysNam"
        Me.SysNam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SysNamLbl.Name = "SysNamLbl"
        Me.SysNamLbl.Text = "System"
        Me.SysNamLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.SysNamLbl, 0, 0)
        Me.FrmLyo.Controls.Add(Me.SysNam, 1, 0)
        '
        'SrcSel
        '
        Me.SrcSel.Name = "SrcSel"
        Me.SrcSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcSel.Text = "..."
        Me.SrcSel.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.SrcSel, 1, 1)
        '
        'SysAli
        '
        Me.SysAli.Name = "SysAli"
        Me.SysAli.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SysAli.Text = ""
        Me.SysAliLbl.Name = "SysAliLbl"
        Me.SysAliLbl.Text = "EPSG"
        Me.SysAliLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.SysAliLbl, 0, 2)
        Me.FrmLyo.Controls.Add(Me.SysAli, 1, 2)
        '
        'SysDes
        '
        Me.SysDes.Name = "SysDes"
        Me.SysDes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SysDes.Text = ""
        Me.SysDesLbl.Name = "SysDesLbl"
        Me.SysDesLbl.Text = "Description"
        Me.SysDesLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.SysDesLbl, 0, 3)
        Me.FrmLyo.Controls.Add(Me.SysDes, 1, 3)
        '
        'SysUni
        '
        Me.SysUni.Name = "SysUni"
        Me.SysUni.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SysUni.Text = ""
        Me.SysUniLbl.Name = "SysUniLbl"
        Me.SysUniLbl.Text = "Units"
        Me.SysUniLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.SysUniLbl, 0, 4)
        Me.FrmLyo.Controls.Add(Me.SysUni, 1, 4)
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
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        Me.Accept.Name = "Accept"
        Me.Accept.Text = "Accept"
        Me.Accept.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.Cancel)
        Me.BtnLyo.Controls.Add(Me.Accept)
        Me.BtnLyo.Controls.Add(Me.ShoHlp)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 5)
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        '
        'PrjDwgSysSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 210)
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "PrjDwgSysSet"
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Drawing Coordinate System"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SysNam As System.Windows.Forms.TextBox
    Friend WithEvents SysNamLbl As System.Windows.Forms.Label
    Friend WithEvents SrcSel As System.Windows.Forms.Button
    Friend WithEvents SysAli As System.Windows.Forms.Label
    Friend WithEvents SysAliLbl As System.Windows.Forms.Label
    Friend WithEvents SysDes As System.Windows.Forms.Label
    Friend WithEvents SysDesLbl As System.Windows.Forms.Label
    Friend WithEvents SysUni As System.Windows.Forms.Label
    Friend WithEvents SysUniLbl As System.Windows.Forms.Label
    Friend WithEvents BtnLyo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
End Class
