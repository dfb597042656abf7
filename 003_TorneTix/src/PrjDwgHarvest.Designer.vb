<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrjDwgHarvest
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
        Me.FilNam = New System.Windows.Forms.TextBox()
        Me.FilNamLbl = New System.Windows.Forms.Label()
        Me.FilAdd = New System.Windows.Forms.Button()
        Me.FilLst = New System.Windows.Forms.ListBox()
        Me.FilLstLbl = New System.Windows.Forms.Label()
        Me.FilDel = New System.Windows.Forms.Button()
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
        Me.FrmLyo.RowCount = 5
        '
        'FilNam
        '
        Me.FilNam.Name = "FilNam"
        Me.FilNam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilNamLbl.Name = "FilNamLbl"
        Me.FilNamLbl.Text = "Drawing File"
        Me.FilNamLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.FilNamLbl, 0, 0)
        Me.FrmLyo.Controls.Add(Me.FilNam, 1, 0)
        '
        'FilAdd
        '
        Me.FilAdd.Name = "FilAdd"
        Me.FilAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilAdd.Text = "Add"
        Me.FilAdd.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.FilAdd, 1, 1)
        '
        'FilLst
        '
        Me.FilLst.Name = "FilLst"
        Me.FilLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilLst.Height = 120
        Me.FilLstLbl.Name = "FilLstLbl"
        Me.FilLstLbl.Text = "Drawings"
        Me.FilLstLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.FilLstLbl, 0, 2)
        Me.FrmLyo.Controls.Add(Me.FilLst, 1, 2)
        '
        'FilDel
        '
        Me.FilDel.Name = "FilDel"
        Me.FilDel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilDel.Text = "Remove"
        Me.FilDel.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.FilDel, 1, 3)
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
        Me.Accept.Name = "Accept"
        Me.Accept.Text = "Harvest"
        Me.Accept.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.Cancel)
        Me.BtnLyo.Controls.Add(Me.Accept)
        Me.BtnLyo.Controls.Add(Me.ShoHlp)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 4)
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        '
        'PrjDwgHarvest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 360)
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "PrjDwgHarvest"
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Drawing Point Harvest"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FilNam As System.Windows.Forms.TextBox
    Friend WithEvents FilNamLbl As System.Windows.Forms.Label
    Friend WithEvents FilAdd As System.Windows.Forms.Button
    Friend WithEvents FilLst As System.Windows.Forms.ListBox
    Friend WithEvents FilLstLbl As System.Windows.Forms.Label
    Friend WithEvents FilDel As System.Windows.Forms.Button
    Friend WithEvents BtnLyo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
End Class
