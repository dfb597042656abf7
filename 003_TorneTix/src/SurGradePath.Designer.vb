<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SurGradePath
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

    'NOTE: The following procedure is required by the Windows Form Designer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TinLbl = New System.Windows.Forms.Label()
        Me.PanSwp = New System.Windows.Forms.CheckBox()
        Me.SurLbl = New System.Windows.Forms.Label()
        Me.SurNam = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.PerLbl = New System.Windows.Forms.Label()
        Me.PerGrd = New System.Windows.Forms.NumericUpDown()
        Me.PrcLab = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SurTyp = New System.Windows.Forms.Label()
        Me.MaxLbl = New System.Windows.Forms.Label()
        Me.MaxVal = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MthPol = New System.Windows.Forms.RadioButton()
        Me.HorLbl = New System.Windows.Forms.Label()
        Me.HorVal = New System.Windows.Forms.NumericUpDown()
        Me.HorPik = New System.Windows.Forms.Button()
        Me.PolLbl = New System.Windows.Forms.Label()
        Me.TolVal = New System.Windows.Forms.NumericUpDown()
        Me.TolPer = New System.Windows.Forms.Label()
        Me.MthTin = New System.Windows.Forms.RadioButton()
        Me.TinDec = New System.Windows.Forms.ComboBox()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Accept
        '
        Me.Accept.AutoSize = True
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(63, 26)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.AutoSize = True
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(74, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(63, 26)
        Me.Cancel.Text = "Cancel"
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = True
        Me.PrmFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Padding = New System.Windows.Forms.Padding(3, 3, 3, 6)
        Me.PrmFrm.Size = New System.Drawing.Size(241, 276)
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmLyo.ColumnCount = 3
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.Controls.Add(Me.TinLbl, 0, 11)
        Me.PrmLyo.Controls.Add(Me.PanSwp, 1, 9)
        Me.PrmLyo.Controls.Add(Me.SurLbl, 0, 0)
        Me.PrmLyo.Controls.Add(Me.SurNam, 1, 0)
        Me.PrmLyo.Controls.Add(Me.Label18, 2, 2)
        Me.PrmLyo.Controls.Add(Me.PerLbl, 0, 2)
        Me.PrmLyo.Controls.Add(Me.PerGrd, 1, 2)
        Me.PrmLyo.Controls.Add(Me.PrcLab, 0, 5)
        Me.PrmLyo.Controls.Add(Me.Label1, 0, 1)
        Me.PrmLyo.Controls.Add(Me.SurTyp, 1, 1)
        Me.PrmLyo.Controls.Add(Me.MaxLbl, 0, 3)
        Me.PrmLyo.Controls.Add(Me.MaxVal, 1, 3)
        Me.PrmLyo.Controls.Add(Me.Label2, 0, 4)
        Me.PrmLyo.Controls.Add(Me.MthPol, 0, 6)
        Me.PrmLyo.Controls.Add(Me.HorLbl, 0, 7)
        Me.PrmLyo.Controls.Add(Me.HorVal, 1, 7)
        Me.PrmLyo.Controls.Add(Me.HorPik, 2, 7)
        Me.PrmLyo.Controls.Add(Me.PolLbl, 0, 8)
        Me.PrmLyo.Controls.Add(Me.TolVal, 1, 8)
        Me.PrmLyo.Controls.Add(Me.TolPer, 2, 8)
        Me.PrmLyo.Controls.Add(Me.MthTin, 0, 10)
        Me.PrmLyo.Controls.Add(Me.TinDec, 1, 11)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 13
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrmLyo.Size = New System.Drawing.Size(235, 254)
        '
        'TinLbl
        '
        Me.TinLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TinLbl.AutoSize = True
        Me.TinLbl.Location = New System.Drawing.Point(32, 250)
        Me.TinLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.TinLbl.Name = "TinLbl"
        Me.TinLbl.Size = New System.Drawing.Size(58, 13)
        Me.TinLbl.Text = "Tolerance:"
        Me.TinLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanSwp
        '
        Me.PanSwp.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.PanSwp, 2)
        Me.PanSwp.Location = New System.Drawing.Point(93, 202)
        Me.PanSwp.Name = "PanSwp"
        Me.PanSwp.Size = New System.Drawing.Size(130, 18)
        Me.PanSwp.Text = "Pan to Switch Points"
        '
        'SurLbl
        '
        Me.SurLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SurLbl.AutoSize = True
        Me.SurLbl.Location = New System.Drawing.Point(43, 7)
        Me.SurLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.SurLbl.Name = "SurLbl"
        Me.SurLbl.Size = New System.Drawing.Size(47, 13)
        Me.SurLbl.Text = "Surface:"
        Me.SurLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SurNam
        '
        Me.SurNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SurNam.BackColor = System.Drawing.SystemColors.Window
        Me.SurNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SurNam.Location = New System.Drawing.Point(93, 3)
        Me.SurNam.Name = "SurNam"
        Me.SurNam.Size = New System.Drawing.Size(113, 21)
        '
        'Label18
        '
        Me.Label18.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(212, 59)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(15, 13)
        Me.Label18.Text = "%"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PerLbl
        '
        Me.PerLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.PerLbl.AutoSize = True
        Me.PerLbl.Location = New System.Drawing.Point(15, 59)
        Me.PerLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PerLbl.Name = "PerLbl"
        Me.PerLbl.Size = New System.Drawing.Size(75, 13)
        Me.PerLbl.Text = "Design Grade:"
        Me.PerLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PerGrd
        '
        Me.PerGrd.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PerGrd.AutoSize = True
        Me.PerGrd.DecimalPlaces = 2
        Me.PerGrd.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.PerGrd.Location = New System.Drawing.Point(93, 56)
        Me.PerGrd.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.PerGrd.Name = "PerGrd"
        Me.PerGrd.Size = New System.Drawing.Size(113, 20)
        Me.PerGrd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PrcLab
        '
        Me.PrcLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.PrcLab.AutoSize = True
        Me.PrcLab.Location = New System.Drawing.Point(3, 111)
        Me.PrcLab.Margin = New System.Windows.Forms.Padding(3, 0, 0, 3)
        Me.PrcLab.Name = "PrcLab"
        Me.PrcLab.Size = New System.Drawing.Size(87, 13)
        Me.PrcLab.Text = "Process Method:"
        Me.PrcLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 33)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.Text = "Surface Type:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SurTyp
        '
        Me.SurTyp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SurTyp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SurTyp.Location = New System.Drawing.Point(93, 30)
        Me.SurTyp.Margin = New System.Windows.Forms.Padding(3)
        Me.SurTyp.Name = "SurTyp"
        Me.SurTyp.Size = New System.Drawing.Size(113, 20)
        Me.SurTyp.Text = "..."
        Me.SurTyp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MaxLbl
        '
        Me.MaxLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MaxLbl.AutoSize = True
        Me.MaxLbl.Location = New System.Drawing.Point(15, 85)
        Me.MaxLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.MaxLbl.Name = "MaxLbl"
        Me.MaxLbl.Size = New System.Drawing.Size(75, 13)
        Me.MaxLbl.Text = "Max Distance:"
        Me.MaxLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MaxVal
        '
        Me.MaxVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MaxVal.AutoSize = True
        Me.MaxVal.DecimalPlaces = 2
        Me.MaxVal.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.MaxVal.Location = New System.Drawing.Point(93, 82)
        Me.MaxVal.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.MaxVal.Name = "MaxVal"
        Me.MaxVal.Size = New System.Drawing.Size(113, 20)
        Me.MaxVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.MaxVal.Value = New Decimal(New Integer() {10, 0, 0, 65536})
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrmLyo.SetColumnSpan(Me.Label2, 3)
        Me.Label2.Location = New System.Drawing.Point(3, 105)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(229, 6)
        '
        'MthPol
        '
        Me.MthPol.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.MthPol, 2)
        Me.MthPol.Location = New System.Drawing.Point(19, 128)
        Me.MthPol.Margin = New System.Windows.Forms.Padding(19, 1, 3, 1)
        Me.MthPol.Name = "MthPol"
        Me.MthPol.Size = New System.Drawing.Size(101, 18)
        Me.MthPol.Text = "Polar Sampling"
        '
        'HorLbl
        '
        Me.HorLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.HorLbl.AutoSize = True
        Me.HorLbl.Location = New System.Drawing.Point(13, 153)
        Me.HorLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.HorLbl.Name = "HorLbl"
        Me.HorLbl.Size = New System.Drawing.Size(77, 13)
        Me.HorLbl.Text = "Horz Distance:"
        Me.HorLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HorVal
        '
        Me.HorVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HorVal.AutoSize = True
        Me.HorVal.DecimalPlaces = 2
        Me.HorVal.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.HorVal.Location = New System.Drawing.Point(93, 150)
        Me.HorVal.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.HorVal.Minimum = New Decimal(New Integer() {10, 0, 0, 65536})
        Me.HorVal.Name = "HorVal"
        Me.HorVal.Size = New System.Drawing.Size(113, 20)
        Me.HorVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.HorVal.Value = New Decimal(New Integer() {10, 0, 0, 65536})
        '
        'HorPik
        '
        Me.HorPik.Location = New System.Drawing.Point(212, 150)
        Me.HorPik.Name = "HorPik"
        Me.HorPik.Size = New System.Drawing.Size(20, 20)
        Me.HorPik.Text = "<"
        '
        'PolLbl
        '
        Me.PolLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.PolLbl.AutoSize = True
        Me.PolLbl.Location = New System.Drawing.Point(32, 179)
        Me.PolLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PolLbl.Name = "PolLbl"
        Me.PolLbl.Size = New System.Drawing.Size(58, 13)
        Me.PolLbl.Text = "Tolerance:"
        Me.PolLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TolVal
        '
        Me.TolVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TolVal.AutoSize = True
        Me.TolVal.DecimalPlaces = 2
        Me.TolVal.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.TolVal.Location = New System.Drawing.Point(93, 176)
        Me.TolVal.Maximum = New Decimal(New Integer() {250, 0, 0, 65536})
        Me.TolVal.Minimum = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.TolVal.Name = "TolVal"
        Me.TolVal.Size = New System.Drawing.Size(113, 20)
        Me.TolVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TolVal.Value = New Decimal(New Integer() {5, 0, 0, 131072})
        '
        'TolPer
        '
        Me.TolPer.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TolPer.AutoSize = True
        Me.TolPer.Location = New System.Drawing.Point(212, 179)
        Me.TolPer.Name = "TolPer"
        Me.TolPer.Size = New System.Drawing.Size(15, 13)
        Me.TolPer.Text = "%"
        Me.TolPer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MthTin
        '
        Me.MthTin.AutoSize = True
        Me.PrmLyo.SetColumnSpan(Me.MthTin, 2)
        Me.MthTin.Location = New System.Drawing.Point(19, 224)
        Me.MthTin.Margin = New System.Windows.Forms.Padding(19, 1, 3, 1)
        Me.MthTin.Name = "MthTin"
        Me.MthTin.Size = New System.Drawing.Size(105, 18)
        Me.MthTin.Text = "TIN Edge Walk"
        '
        'TinDec
        '
        Me.TinDec.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TinDec.BackColor = System.Drawing.SystemColors.Window
        Me.TinDec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TinDec.Items.AddRange(New Object() {"0.0", "0.00", "0.000", "0.0000", "0.00000", "0.000000", "0.0000000", "0.00000000"})
        Me.TinDec.Location = New System.Drawing.Point(93, 246)
        Me.TinDec.Name = "TinDec"
        Me.TinDec.Size = New System.Drawing.Size(113, 21)
        '
        'ShoHlp
        '
        Me.ShoHlp.AutoSize = True
        Me.ShoHlp.Location = New System.Drawing.Point(145, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(65, 26)
        Me.ShoHlp.Text = "Help ..."
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(247, 320)
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.BtnLyo.AutoSize = True
        Me.BtnLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(17, 285)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(213, 32)
        '
        'SurGradePath
        '
        Me.AcceptButton = Me.Accept
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(253, 326)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(265, 300)
        Me.Name = "SurGradePath"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Grade Polyline"
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.BtnLyo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents Accept As Button
    Public WithEvents Cancel As Button
    Public WithEvents PrmFrm As GroupBox
    Public WithEvents SurNam As ComboBox
    Public WithEvents SurLbl As Label
    Public WithEvents HorLbl As Label
    Public WithEvents PerLbl As Label
    Public WithEvents Label18 As Label
    Public WithEvents PolLbl As Label
    Public WithEvents TolPer As Label
    Public WithEvents ShoHlp As Button
    Public WithEvents PanSwp As CheckBox
    Friend WithEvents PrmLyo As TableLayoutPanel
    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents BtnLyo As TableLayoutPanel
    Friend WithEvents PerGrd As NumericUpDown
    Friend WithEvents HorVal As NumericUpDown
    Friend WithEvents TolVal As NumericUpDown
    Public WithEvents MaxLbl As Label
    Friend WithEvents MaxVal As NumericUpDown
    Friend WithEvents HorPik As Button
    Public WithEvents PrcLab As Label
    Friend WithEvents MthTin As RadioButton
    Friend WithEvents MthPol As RadioButton
    Public WithEvents Label1 As Label
    Public WithEvents SurTyp As Label
    Friend WithEvents Label2 As Label
    Public WithEvents TinLbl As Label
    Public WithEvents TinDec As ComboBox
End Class
