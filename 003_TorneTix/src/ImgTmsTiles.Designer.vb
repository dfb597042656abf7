<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImgTmsTiles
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
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TilSrv = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TilLev = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.WinMin = New System.Windows.Forms.TextBox()
        Me.WinPik = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.WinMax = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TilFol = New System.Windows.Forms.TextBox()
        Me.FolSel = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TilLay = New System.Windows.Forms.ComboBox()
        Me.TilCnt = New System.Windows.Forms.Label()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        '
        'PrmLyo
        '
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.ColumnCount = 3
        Me.PrmLyo.RowCount = 7
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label1.AutoSize = True
        Me.Label1.Text = "Tile Server:"
        '
        'TilSrv
        '
        Me.TilSrv.Name = "TilSrv"
        Me.TilSrv.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label2.AutoSize = True
        Me.Label2.Text = "Zoom Level:"
        '
        'TilLev
        '
        Me.TilLev.Name = "TilLev"
        Me.TilLev.Minimum = 1
        Me.TilLev.Maximum = 19
        Me.TilLev.Value = 15
        '
        'Label3
        '
        Me.Label3.Name = "Label3"
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label3.AutoSize = True
        Me.Label3.Text = "Lower Left:"
        '
        'WinMin
        '
        Me.WinMin.Name = "WinMin"
        Me.WinMin.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'WinPik
        '
        Me.WinPik.Name = "WinPik"
        Me.WinPik.Text = "..."
        Me.WinPik.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'Label4
        '
        Me.Label4.Name = "Label4"
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label4.AutoSize = True
        Me.Label4.Text = "Upper Right:"
        '
        'WinMax
        '
        Me.WinMax.Name = "WinMax"
        Me.WinMax.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'Label5
        '
        Me.Label5.Name = "Label5"
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label5.AutoSize = True
        Me.Label5.Text = "Folder:"
        '
        'TilFol
        '
        Me.TilFol.Name = "TilFol"
        Me.TilFol.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'FolSel
        '
        Me.FolSel.Name = "FolSel"
        Me.FolSel.Text = "..."
        Me.FolSel.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'Label6
        '
        Me.Label6.Name = "Label6"
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label6.AutoSize = True
        Me.Label6.Text = "Layer:"
        '
        'TilLay
        '
        Me.TilLay.Name = "TilLay"
        Me.TilLay.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'TilCnt
        '
        Me.TilCnt.Name = "TilCnt"
        Me.TilCnt.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TilCnt.AutoSize = True
        Me.TilCnt.Text = "Tiles: 0"
        '
        'BtnLyo
        '
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        '
        'Accept
        '
        Me.Accept.Name = "Accept"
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Text = "Cancel"
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'ShoHlp
        '
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.Text = "Help"
        Me.Controls.Add(Me.FrmLyo)
        Me.FrmLyo.Controls.Add(Me.PrmLyo, 0, 0)
        Me.PrmLyo.Controls.Add(Me.Label1, 0, 0)
        Me.PrmLyo.Controls.Add(Me.TilSrv, 1, 0)
        Me.PrmLyo.Controls.Add(Me.Label2, 0, 1)
        Me.PrmLyo.Controls.Add(Me.TilLev, 1, 1)
        Me.PrmLyo.Controls.Add(Me.Label3, 0, 2)
        Me.PrmLyo.Controls.Add(Me.WinMin, 1, 2)
        Me.PrmLyo.Controls.Add(Me.WinPik, 2, 2)
        Me.PrmLyo.Controls.Add(Me.Label4, 0, 3)
        Me.PrmLyo.Controls.Add(Me.WinMax, 1, 3)
        Me.PrmLyo.Controls.Add(Me.Label5, 0, 4)
        Me.PrmLyo.Controls.Add(Me.TilFol, 1, 4)
        Me.PrmLyo.Controls.Add(Me.FolSel, 2, 4)
        Me.PrmLyo.Controls.Add(Me.Label6, 0, 5)
        Me.PrmLyo.Controls.Add(Me.TilLay, 1, 5)
        Me.PrmLyo.Controls.Add(Me.TilCnt, 1, 6)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        '
        'ImgTmsTiles
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(420, 260)
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Map Tiles"
        Me.Name = "ImgTmsTiles"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TilSrv As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TilLev As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents WinMin As System.Windows.Forms.TextBox
    Friend WithEvents WinPik As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents WinMax As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TilFol As System.Windows.Forms.TextBox
    Friend WithEvents FolSel As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TilLay As System.Windows.Forms.ComboBox
    Friend WithEvents TilCnt As System.Windows.Forms.Label
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
End Class
