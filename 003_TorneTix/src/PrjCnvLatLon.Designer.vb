<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrjCnvLatLon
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
        Me.LatVal = New System.Windows.Forms.TextBox()
        Me.LatValLbl = New System.Windows.Forms.Label()
        Me.LonVal = New System.Windows.Forms.TextBox()
        Me.LonValLbl = New System.Windows.Forms.Label()
        Me.ToDwg = New System.Windows.Forms.Button()
        Me.CrdX = New System.Windows.Forms.TextBox()
        Me.CrdXLbl = New System.Windows.Forms.Label()
        Me.CrdY = New System.Windows.Forms.TextBox()
        Me.CrdYLbl = New System.Windows.Forms.Label()
        Me.ToGeo = New System.Windows.Forms.Button()
        Me.PntSel = New System.Windows.Forms.Button()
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
        Me.FrmLyo.RowCount = 8
        '
        'LatVal
        '
        Me.LatVal.Name = "LatVal"
        Me.LatVal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LatValLbl.Name = "LatValLbl"
        Me.LatValLbl.Text = "Latitude"
        Me.LatValLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.LatValLbl, 0, 0)
        Me.FrmLyo.Controls.Add(Me.LatVal, 1, 0)
        '
        'LonVal
        '
        Me.LonVal.Name = "LonVal"
        Me.LonVal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LonValLbl.Name = "LonValLbl"
        Me.LonValLbl.Text = "Longitude"
        Me.LonValLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.LonValLbl, 0, 1)
        Me.FrmLyo.Controls.Add(Me.LonVal, 1, 1)
        '
        'ToDwg
        '
        Me.ToDwg.Name = "ToDwg"
        Me.ToDwg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToDwg.Text = "To Drawing"
        Me.ToDwg.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.ToDwg, 1, 2)
        '
        'CrdX
        '
        Me.CrdX.Name = "CrdX"
        Me.CrdX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CrdXLbl.Name = "CrdXLbl"
        Me.CrdXLbl.Text = "X (Easting)"
        Me.CrdXLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.CrdXLbl, 0, 3)
        Me.FrmLyo.Controls.Add(Me.CrdX, 1, 3)
        '
        'CrdY
        '
        Me.CrdY.Name = "CrdY"
        Me.CrdY.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CrdYLbl.Name = "CrdYLbl"
        Me.CrdYLbl.Text = "Y (Northing)"
        Me.CrdYLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.CrdYLbl, 0, 4)
        Me.FrmLyo.Controls.Add(Me.CrdY, 1, 4)
        '
        'ToGeo
        '
        Me.ToGeo.Name = "ToGeo"
        Me.ToGeo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToGeo.Text = "To Lat/Lon"
        Me.ToGeo.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.ToGeo, 1, 5)
        '
        'PntSel
        '
        Me.PntSel.Name = "PntSel"
        Me.PntSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PntSel.Text = "Pick Point"
        Me.PntSel.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.PntSel, 1, 6)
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
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 7)
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        '
        'PrjCnvLatLon
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 270)
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "PrjCnvLatLon"
        Me.CancelButton = Me.Cancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Latitude/Longitude Conversion"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LatVal As System.Windows.Forms.TextBox
    Friend WithEvents LatValLbl As System.Windows.Forms.Label
    Friend WithEvents LonVal As System.Windows.Forms.TextBox
    Friend WithEvents LonValLbl As System.Windows.Forms.Label
    Friend WithEvents ToDwg As System.Windows.Forms.Button
    Friend WithEvents CrdX As System.Windows.Forms.TextBox
    Friend WithEvents CrdXLbl As System.Windows.Forms.Label
    Friend WithEvents CrdY As System.Windows.Forms.TextBox
    Friend WithEvents CrdYLbl As System.Windows.Forms.Label
    Friend WithEvents ToGeo As System.Windows.Forms.Button
    Friend WithEvents PntSel As System.Windows.Forms.Button
    Friend WithEvents BtnLyo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
End Class
