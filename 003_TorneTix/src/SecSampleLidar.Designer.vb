<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SecSampleLidar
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
        Me.FilBro = New System.Windows.Forms.Button()
        Me.AliLst = New System.Windows.Forms.ComboBox()
        Me.AliLstLbl = New System.Windows.Forms.Label()
        Me.SerLst = New System.Windows.Forms.ComboBox()
        Me.SerLstLbl = New System.Windows.Forms.Label()
        Me.WidVal = New System.Windows.Forms.TextBox()
        Me.WidValLbl = New System.Windows.Forms.Label()
        Me.LayNam = New System.Windows.Forms.TextBox()
        Me.LayNamLbl = New System.Windows.Forms.Label()
        Me.StaLbl = New System.Windows.Forms.Label()
        Me.BtnLyo = New System.Windows.Forms.FlowLayoutPanel()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.SmpPrc = New System.Windows.Forms.Button()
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
        'FilNam
        '
        Me.FilNam.Name = "FilNam"
        Me.FilNam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilNamLbl.Name = "FilNamLbl"
        Me.FilNamLbl.Text = "Lidar File"
        Me.FilNamLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilNamLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.FilNamLbl, 0, 0)
        Me.FrmLyo.Controls.Add(Me.FilNam, 1, 0)
        '
        'FilBro
        '
        Me.FilBro.Name = "FilBro"
        Me.FilBro.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilBro.Text = "Browse ..."
        Me.FilBro.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.FilBro, 0, 1)
        Me.FrmLyo.SetColumnSpan(Me.FilBro, 2)
        '
        'AliLst
        '
        Me.AliLst.Name = "AliLst"
        Me.AliLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AliLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AliLstLbl.Name = "AliLstLbl"
        Me.AliLstLbl.Text = "Alignment"
        Me.AliLstLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AliLstLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.AliLstLbl, 0, 2)
        Me.FrmLyo.Controls.Add(Me.AliLst, 1, 2)
        '
        'SerLst
        '
        Me.SerLst.Name = "SerLst"
        Me.SerLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SerLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SerLstLbl.Name = "SerLstLbl"
        Me.SerLstLbl.Text = "Sample Line Group"
        Me.SerLstLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SerLstLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.SerLstLbl, 0, 3)
        Me.FrmLyo.Controls.Add(Me.SerLst, 1, 3)
        '
        'WidVal
        '
        Me.WidVal.Name = "WidVal"
        Me.WidVal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WidVal.Text = "1.0"
        Me.WidValLbl.Name = "WidValLbl"
        Me.WidValLbl.Text = "Band Width"
        Me.WidValLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WidValLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.WidValLbl, 0, 4)
        Me.FrmLyo.Controls.Add(Me.WidVal, 1, 4)
        '
        'LayNam
        '
        Me.LayNam.Name = "LayNam"
        Me.LayNam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayNam.Text = "SEC-LIDAR"
        Me.LayNamLbl.Name = "LayNamLbl"
        Me.LayNamLbl.Text = "Layer"
        Me.LayNamLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayNamLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.LayNamLbl, 0, 5)
        Me.FrmLyo.Controls.Add(Me.LayNam, 1, 5)
        '
        'StaLbl
        '
        Me.StaLbl.Name = "StaLbl"
        Me.StaLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.StaLbl, 0, 6)
        Me.FrmLyo.SetColumnSpan(Me.StaLbl, 2)
        '
        'BtnLyo
        '
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnLyo.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.BtnLyo.AutoSize = True
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Text = "Close"
        Me.Cancel.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.Cancel)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.ShoHlp)
        Me.SmpPrc.Name = "SmpPrc"
        Me.SmpPrc.Text = "Process"
        Me.SmpPrc.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.SmpPrc)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 7)
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        '
        'SecSampleLidar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "SecSampleLidar"
        Me.ClientSize = New System.Drawing.Size(440, 360)
        Me.CancelButton = Me.Cancel
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Sample Lines from Lidar"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FilNam As System.Windows.Forms.TextBox
    Friend WithEvents FilNamLbl As System.Windows.Forms.Label
    Friend WithEvents FilBro As System.Windows.Forms.Button
    Friend WithEvents AliLst As System.Windows.Forms.ComboBox
    Friend WithEvents AliLstLbl As System.Windows.Forms.Label
    Friend WithEvents SerLst As System.Windows.Forms.ComboBox
    Friend WithEvents SerLstLbl As System.Windows.Forms.Label
    Friend WithEvents WidVal As System.Windows.Forms.TextBox
    Friend WithEvents WidValLbl As System.Windows.Forms.Label
    Friend WithEvents LayNam As System.Windows.Forms.TextBox
    Friend WithEvents LayNamLbl As System.Windows.Forms.Label
    Friend WithEvents StaLbl As System.Windows.Forms.Label
    Friend WithEvents BtnLyo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents SmpPrc As System.Windows.Forms.Button
End Class
