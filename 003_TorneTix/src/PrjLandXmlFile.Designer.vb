<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrjLandXmlFile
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
        Me.InpFil = New System.Windows.Forms.TextBox()
        Me.InpFilLbl = New System.Windows.Forms.Label()
        Me.OutFil = New System.Windows.Forms.TextBox()
        Me.OutFilLbl = New System.Windows.Forms.Label()
        Me.SrcNam = New System.Windows.Forms.TextBox()
        Me.SrcNamLbl = New System.Windows.Forms.Label()
        Me.SrcSel = New System.Windows.Forms.Button()
        Me.TarNam = New System.Windows.Forms.TextBox()
        Me.TarNamLbl = New System.Windows.Forms.Label()
        Me.TarSel = New System.Windows.Forms.Button()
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
        'InpFil
        '
        Me.InpFil.Name = "InpFil"
        Me.InpFil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InpFilLbl.Name = "InpFilLbl"
        Me.InpFilLbl.Text = "Input File"
        Me.InpFilLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.InpFilLbl, 0, 0)
        Me.FrmLyo.Controls.Add(Me.InpFil, 1, 0)
        '
        'OutFil
        '
        Me.OutFil.Name = "OutFil"
        Me.OutFil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OutFilLbl.Name = "OutFilLbl"
        Me.OutFilLbl.Text = "Output File"
        Me.OutFilLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.OutFilLbl, 0, 1)
        Me.FrmLyo.Controls.Add(Me.OutFil, 1, 1)
        '
        'SrcNam
        '
        Me.SrcNam.Name = "SrcNam"
        Me.SrcNam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcNamLbl.Name = "SrcNamLbl"
        Me.SrcNamLbl.Text = "Source System"
        Me.SrcNamLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.SrcNamLbl, 0, 2)
        Me.FrmLyo.Controls.Add(Me.SrcNam, 1, 2)
        '
        'SrcSel
        '
        Me.SrcSel.Name = "SrcSel"
        Me.SrcSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcSel.Text = "..."
        Me.SrcSel.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.SrcSel, 1, 3)
        '
        'TarNam
        '
        Me.TarNam.Name = "TarNam"
        Me.TarNam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TarNamLbl.Name = "TarNamLbl"
        Me.TarNamLbl.Text = "Target System"
        Me.TarNamLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.TarNamLbl, 0, 4)
        Me.FrmLyo.Controls.Add(Me.TarNam, 1, 4)
        '
        'TarSel
        '
        Me.TarSel.Name = "TarSel"
        Me.TarSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TarSel.Text = "..."
        Me.TarSel.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.TarSel, 1, 5)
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
        Me.Accept.Text = "Transform"
        Me.Accept.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.Cancel)
        Me.BtnLyo.Controls.Add(Me.Accept)
        Me.BtnLyo.Controls.Add(Me.ShoHlp)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 6)
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        '
        'PrjLandXmlFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 240)
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "PrjLandXmlFile"
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "LandXML File Transform"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents InpFil As System.Windows.Forms.TextBox
    Friend WithEvents InpFilLbl As System.Windows.Forms.Label
    Friend WithEvents OutFil As System.Windows.Forms.TextBox
    Friend WithEvents OutFilLbl As System.Windows.Forms.Label
    Friend WithEvents SrcNam As System.Windows.Forms.TextBox
    Friend WithEvents SrcNamLbl As System.Windows.Forms.Label
    Friend WithEvents SrcSel As System.Windows.Forms.Button
    Friend WithEvents TarNam As System.Windows.Forms.TextBox
    Friend WithEvents TarNamLbl As System.Windows.Forms.Label
    Friend WithEvents TarSel As System.Windows.Forms.Button
    Friend WithEvents BtnLyo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
End Class
