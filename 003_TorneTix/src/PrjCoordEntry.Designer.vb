<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrjCoordEntry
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
        Me.CrdX = New System.Windows.Forms.TextBox()
        Me.CrdXLbl = New System.Windows.Forms.Label()
        Me.CrdY = New System.Windows.Forms.TextBox()
        Me.CrdYLbl = New System.Windows.Forms.Label()
        Me.CrdZ = New System.Windows.Forms.TextBox()
        Me.CrdZLbl = New System.Windows.Forms.Label()
        Me.DwgPnt = New System.Windows.Forms.Label()
        Me.DwgPntLbl = New System.Windows.Forms.Label()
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
        Me.FrmLyo.RowCount = 7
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
        'CrdX
        '
        Me.CrdX.Name = "CrdX"
        Me.CrdX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CrdXLbl.Name = "CrdXLbl"
        Me.CrdXLbl.Text = "X / Longitude"
        Me.CrdXLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.CrdXLbl, 0, 2)
        Me.FrmLyo.Controls.Add(Me.CrdX, 1, 2)
        '
        'CrdY
        '
        Me.CrdY.Name = "CrdY"
        Me.CrdY.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CrdYLbl.Name = "CrdYLbl"
        Me.CrdYLbl.Text = "Y / Latitude"
        Me.CrdYLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.CrdYLbl, 0, 3)
        Me.FrmLyo.Controls.Add(Me.CrdY, 1, 3)
        '
        'CrdZ
        '
        Me.CrdZ.Name = "CrdZ"
        Me.CrdZ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CrdZLbl.Name = "CrdZLbl"
        Me.CrdZLbl.Text = "Z"
        Me.CrdZLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.CrdZLbl, 0, 4)
        Me.FrmLyo.Controls.Add(Me.CrdZ, 1, 4)
        '
        'DwgPnt
        '
        Me.DwgPnt.Name = "DwgPnt"
        Me.DwgPnt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DwgPnt.Text = ""
        Me.DwgPntLbl.Name = "DwgPntLbl"
        Me.DwgPntLbl.Text = "Drawing Point"
        Me.DwgPntLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.DwgPntLbl, 0, 5)
        Me.FrmLyo.Controls.Add(Me.DwgPnt, 1, 5)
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
        Me.Accept.Text = "Add Point"
        Me.Accept.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.Cancel)
        Me.BtnLyo.Controls.Add(Me.Accept)
        Me.BtnLyo.Controls.Add(Me.ShoHlp)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 6)
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        '
        'PrjCoordEntry
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 240)
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "PrjCoordEntry"
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Coordinate Entry"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SysNam As System.Windows.Forms.TextBox
    Friend WithEvents SysNamLbl As System.Windows.Forms.Label
    Friend WithEvents SrcSel As System.Windows.Forms.Button
    Friend WithEvents CrdX As System.Windows.Forms.TextBox
    Friend WithEvents CrdXLbl As System.Windows.Forms.Label
    Friend WithEvents CrdY As System.Windows.Forms.TextBox
    Friend WithEvents CrdYLbl As System.Windows.Forms.Label
    Friend WithEvents CrdZ As System.Windows.Forms.TextBox
    Friend WithEvents CrdZLbl As System.Windows.Forms.Label
    Friend WithEvents DwgPnt As System.Windows.Forms.Label
    Friend WithEvents DwgPntLbl As System.Windows.Forms.Label
    Friend WithEvents BtnLyo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
End Class
