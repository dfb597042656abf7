<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrjCursorTrack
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
        Me.DwgCrd = New System.Windows.Forms.Label()
        Me.DwgCrdLbl = New System.Windows.Forms.Label()
        Me.GeoCrd = New System.Windows.Forms.Label()
        Me.GeoCrdLbl = New System.Windows.Forms.Label()
        Me.AltCrd = New System.Windows.Forms.Label()
        Me.AltCrdLbl = New System.Windows.Forms.Label()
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
        Me.FrmLyo.RowCount = 3
        '
        'DwgCrd
        '
        Me.DwgCrd.Name = "DwgCrd"
        Me.DwgCrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DwgCrd.Text = ""
        Me.DwgCrdLbl.Name = "DwgCrdLbl"
        Me.DwgCrdLbl.Text = "Drawing"
        Me.DwgCrdLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.DwgCrdLbl, 0, 0)
        Me.FrmLyo.Controls.Add(Me.DwgCrd, 1, 0)
        '
        'GeoCrd
        '
        Me.GeoCrd.Name = "GeoCrd"
        Me.GeoCrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeoCrd.Text = ""
        Me.GeoCrdLbl.Name = "GeoCrdLbl"
        Me.GeoCrdLbl.Text = "Lat/Lon"
        Me.GeoCrdLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.GeoCrdLbl, 0, 1)
        Me.FrmLyo.Controls.Add(Me.GeoCrd, 1, 1)
        '
        'AltCrd
        '
        Me.AltCrd.Name = "AltCrd"
        Me.AltCrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AltCrd.Text = ""
        Me.AltCrdLbl.Name = "AltCrdLbl"
        Me.AltCrdLbl.Text = "Alternate"
        Me.AltCrdLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.AltCrdLbl, 0, 2)
        Me.FrmLyo.Controls.Add(Me.AltCrd, 1, 2)
        '
        'PrjCursorTrack
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 150)
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "PrjCursorTrack"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DwgCrd As System.Windows.Forms.Label
    Friend WithEvents DwgCrdLbl As System.Windows.Forms.Label
    Friend WithEvents GeoCrd As System.Windows.Forms.Label
    Friend WithEvents GeoCrdLbl As System.Windows.Forms.Label
    Friend WithEvents AltCrd As System.Windows.Forms.Label
    Friend WithEvents AltCrdLbl As System.Windows.Forms.Label
End Class
