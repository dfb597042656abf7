<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrjExcelParse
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
        Me.FilRed = New System.Windows.Forms.Button()
        Me.SysNam = New System.Windows.Forms.TextBox()
        Me.SysNamLbl = New System.Windows.Forms.Label()
        Me.SrcSel = New System.Windows.Forms.Button()
        Me.XCol = New System.Windows.Forms.ComboBox()
        Me.XColLbl = New System.Windows.Forms.Label()
        Me.YCol = New System.Windows.Forms.ComboBox()
        Me.YColLbl = New System.Windows.Forms.Label()
        Me.ZCol = New System.Windows.Forms.ComboBox()
        Me.ZColLbl = New System.Windows.Forms.Label()
        Me.NamCol = New System.Windows.Forms.ComboBox()
        Me.NamColLbl = New System.Windows.Forms.Label()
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
        Me.FrmLyo.RowCount = 9
        '
        'FilNam
        '
        Me.FilNam.Name = "FilNam"
        Me.FilNam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilNamLbl.Name = "FilNamLbl"
        Me.FilNamLbl.Text = "Data File"
        Me.FilNamLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.FilNamLbl, 0, 0)
        Me.FrmLyo.Controls.Add(Me.FilNam, 1, 0)
        '
        'FilRed
        '
        Me.FilRed.Name = "FilRed"
        Me.FilRed.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilRed.Text = "Read"
        Me.FilRed.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.FilRed, 1, 1)
        '
        'SysNam
        '
        Me.SysNam.Name = "SysNam"
        Me.SysNam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SysNamLbl.Name = "SysNamLbl"
        Me.SysNamLbl.Text = "System"
        Me.SysNamLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.SysNamLbl, 0, 2)
        Me.FrmLyo.Controls.Add(Me.SysNam, 1, 2)
        '
        'SrcSel
        '
        Me.SrcSel.Name = "SrcSel"
        Me.SrcSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcSel.Text = "..."
        Me.SrcSel.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.SrcSel, 1, 3)
        '
        'XCol
        '
        Me.XCol.Name = "XCol"
        Me.XCol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.XColLbl.Name = "XColLbl"
        Me.XColLbl.Text = "X / Longitude Column"
        Me.XColLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.XColLbl, 0, 4)
        Me.FrmLyo.Controls.Add(Me.XCol, 1, 4)
        '
        'YCol
        '
        Me.YCol.Name = "YCol"
        Me.YCol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.YCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.YColLbl.Name = "YColLbl"
        Me.YColLbl.Text = "Y / Latitude Column"
        Me.YColLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.YColLbl, 0, 5)
        Me.FrmLyo.Controls.Add(Me.YCol, 1, 5)
        '
        'ZCol
        '
        Me.ZCol.Name = "ZCol"
        Me.ZCol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ZCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ZColLbl.Name = "ZColLbl"
        Me.ZColLbl.Text = "Z Column"
        Me.ZColLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.ZColLbl, 0, 6)
        Me.FrmLyo.Controls.Add(Me.ZCol, 1, 6)
        '
        'NamCol
        '
        Me.NamCol.Name = "NamCol"
        Me.NamCol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NamCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NamColLbl.Name = "NamColLbl"
        Me.NamColLbl.Text = "Name Column"
        Me.NamColLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.NamColLbl, 0, 7)
        Me.FrmLyo.Controls.Add(Me.NamCol, 1, 7)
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
        Me.Accept.Text = "Add Points"
        Me.Accept.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.Cancel)
        Me.BtnLyo.Controls.Add(Me.Accept)
        Me.BtnLyo.Controls.Add(Me.ShoHlp)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 8)
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        '
        'PrjExcelParse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 300)
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "PrjExcelParse"
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Spreadsheet Coordinates"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FilNam As System.Windows.Forms.TextBox
    Friend WithEvents FilNamLbl As System.Windows.Forms.Label
    Friend WithEvents FilRed As System.Windows.Forms.Button
    Friend WithEvents SysNam As System.Windows.Forms.TextBox
    Friend WithEvents SysNamLbl As System.Windows.Forms.Label
    Friend WithEvents SrcSel As System.Windows.Forms.Button
    Friend WithEvents XCol As System.Windows.Forms.ComboBox
    Friend WithEvents XColLbl As System.Windows.Forms.Label
    Friend WithEvents YCol As System.Windows.Forms.ComboBox
    Friend WithEvents YColLbl As System.Windows.Forms.Label
    Friend WithEvents ZCol As System.Windows.Forms.ComboBox
    Friend WithEvents ZColLbl As System.Windows.Forms.Label
    Friend WithEvents NamCol As System.Windows.Forms.ComboBox
    Friend WithEvents NamColLbl As System.Windows.Forms.Label
    Friend WithEvents BtnLyo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
End Class
