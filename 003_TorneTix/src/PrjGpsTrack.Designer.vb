<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrjGpsTrack
    Inherits System.Windows.Forms.UserControl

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
        Me.PrtNam = New System.Windows.Forms.TextBox()
        Me.PrtNamLbl = New System.Windows.Forms.Label()
        Me.GpsPos = New System.Windows.Forms.Label()
        Me.GpsPosLbl = New System.Windows.Forms.Label()
        Me.GpsStr = New System.Windows.Forms.Button()
        Me.GpsStp = New System.Windows.Forms.Button()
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
        'PrtNam
        '
        Me.PrtNam.Name = "PrtNam"
        Me.PrtNam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrtNamLbl.Name = "PrtNamLbl"
        Me.PrtNamLbl.Text = "Port / File"
        Me.PrtNamLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.PrtNamLbl, 0, 0)
        Me.FrmLyo.Controls.Add(Me.PrtNam, 1, 0)
        '
        'GpsPos
        '
        Me.GpsPos.Name = "GpsPos"
        Me.GpsPos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GpsPos.Text = ""
        Me.GpsPosLbl.Name = "GpsPosLbl"
        Me.GpsPosLbl.Text = "Position"
        Me.GpsPosLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.GpsPosLbl, 0, 1)
        Me.FrmLyo.Controls.Add(Me.GpsPos, 1, 1)
        '
        'GpsStr
        '
        Me.GpsStr.Name = "GpsStr"
        Me.GpsStr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GpsStr.Text = "Start"
        Me.GpsStr.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.GpsStr, 1, 2)
        '
        'GpsStp
        '
        Me.GpsStp.Name = "GpsStp"
        Me.GpsStp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GpsStp.Text = "Stop"
        Me.GpsStp.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.GpsStp, 1, 3)
        '
        'PrjGpsTrack
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 180)
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "PrjGpsTrack"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrtNam As System.Windows.Forms.TextBox
    Friend WithEvents PrtNamLbl As System.Windows.Forms.Label
    Friend WithEvents GpsPos As System.Windows.Forms.Label
    Friend WithEvents GpsPosLbl As System.Windows.Forms.Label
    Friend WithEvents GpsStr As System.Windows.Forms.Button
    Friend WithEvents GpsStp As System.Windows.Forms.Button
End Class
