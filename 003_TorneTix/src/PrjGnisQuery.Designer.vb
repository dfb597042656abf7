<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrjGnisQuery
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
        Me.QryNam = New System.Windows.Forms.TextBox()
        Me.QryNamLbl = New System.Windows.Forms.Label()
        Me.QryRun = New System.Windows.Forms.Button()
        Me.ResLst = New System.Windows.Forms.ListBox()
        Me.ResLstLbl = New System.Windows.Forms.Label()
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
        Me.FrmLyo.RowCount = 4
        '
        'QryNam
        '
        Me.QryNam.Name = "QryNam"
        Me.QryNam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.QryNamLbl.Name = "QryNamLbl"
        Me.QryNamLbl.Text = "Place Name"
        Me.QryNamLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.QryNamLbl, 0, 0)
        Me.FrmLyo.Controls.Add(Me.QryNam, 1, 0)
        '
        'QryRun
        '
        Me.QryRun.Name = "QryRun"
        Me.QryRun.Dock = System.Windows.Forms.DockStyle.Fill
        Me.QryRun.Text = "Search"
        Me.QryRun.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.QryRun, 1, 1)
        '
        'ResLst
        '
        Me.ResLst.Name = "ResLst"
        Me.ResLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResLst.Height = 120
        Me.ResLstLbl.Name = "ResLstLbl"
        Me.ResLstLbl.Text = "Results"
        Me.ResLstLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.ResLstLbl, 0, 2)
        Me.FrmLyo.Controls.Add(Me.ResLst, 1, 2)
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
        Me.Accept.Text = "Insert"
        Me.Accept.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.Cancel)
        Me.BtnLyo.Controls.Add(Me.Accept)
        Me.BtnLyo.Controls.Add(Me.ShoHlp)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 3)
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        '
        'PrjGnisQuery
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 330)
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "PrjGnisQuery"
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Place Name Query"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents QryNam As System.Windows.Forms.TextBox
    Friend WithEvents QryNamLbl As System.Windows.Forms.Label
    Friend WithEvents QryRun As System.Windows.Forms.Button
    Friend WithEvents ResLst As System.Windows.Forms.ListBox
    Friend WithEvents ResLstLbl As System.Windows.Forms.Label
    Friend WithEvents BtnLyo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
End Class
