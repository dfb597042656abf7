<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DrwTxtAlongForm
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
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.ShoHlp = New System.Windows.Forms.Button()
    Me.Accept = New System.Windows.Forms.Button()
    Me.Cancel = New System.Windows.Forms.Button()
    Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.TxtStr = New System.Windows.Forms.TextBox()
    Me.SpcLab = New System.Windows.Forms.Label()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.SpcFac = New System.Windows.Forms.NumericUpDown()
    Me.VerLab = New System.Windows.Forms.Label()
    Me.VerOfs = New System.Windows.Forms.NumericUpDown()
    Me.TxtHgt = New System.Windows.Forms.NumericUpDown()
    Me.HgtLbl = New System.Windows.Forms.Label()
    Me.TxtSty = New System.Windows.Forms.ComboBox()
    Me.LinPos = New System.Windows.Forms.ComboBox()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.TxtRev = New System.Windows.Forms.CheckBox()
    Me.StrLbl = New System.Windows.Forms.Label()
    Me.BtnLyo.SuspendLayout()
    Me.FrmLyo.SuspendLayout()
    Me.SuspendLayout()
    '
    'BtnLyo
    '
    Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
    Me.BtnLyo.ColumnCount = 3
    Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 4)
    Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
    Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
    Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
    Me.BtnLyo.Location = New System.Drawing.Point(21, 168)
    Me.BtnLyo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
    Me.BtnLyo.Name = "BtnLyo"
    Me.BtnLyo.RowCount = 1
    Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.BtnLyo.Size = New System.Drawing.Size(214, 32)
    '
    'ShoHlp
    '
    Me.ShoHlp.DialogResult = System.Windows.Forms.DialogResult.None
    Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ShoHlp.Location = New System.Drawing.Point(146, 3)
    Me.ShoHlp.Name = "ShoHlp"
    Me.ShoHlp.Size = New System.Drawing.Size(65, 26)
    Me.ShoHlp.Text = "Help ..."
    '
    'Accept
    '
    Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Accept.Location = New System.Drawing.Point(3, 3)
    Me.Accept.Name = "Accept"
    Me.Accept.Size = New System.Drawing.Size(65, 26)
    Me.Accept.Text = "OK"
    '
    'Cancel
    '
    Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Cancel.Location = New System.Drawing.Point(74, 3)
    Me.Cancel.Name = "Cancel"
    Me.Cancel.Size = New System.Drawing.Size(66, 26)
    Me.Cancel.Text = "Cancel"
    '
    'FrmLyo
    '
    Me.FrmLyo.ColumnCount = 4
    Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.FrmLyo.Controls.Add(Me.TxtStr, 1, 0)
    Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 5)
    Me.FrmLyo.Controls.Add(Me.SpcLab, 2, 2)
    Me.FrmLyo.Controls.Add(Me.Label3, 0, 1)
    Me.FrmLyo.Controls.Add(Me.SpcFac, 3, 2)
    Me.FrmLyo.Controls.Add(Me.VerLab, 2, 3)
    Me.FrmLyo.Controls.Add(Me.VerOfs, 3, 3)
    Me.FrmLyo.Controls.Add(Me.TxtHgt, 1, 2)
    Me.FrmLyo.Controls.Add(Me.HgtLbl, 0, 2)
    Me.FrmLyo.Controls.Add(Me.TxtSty, 1, 1)
    Me.FrmLyo.Controls.Add(Me.LinPos, 1, 3)
    Me.FrmLyo.Controls.Add(Me.Label1, 0, 3)
    Me.FrmLyo.Controls.Add(Me.TxtRev, 1, 4)
    Me.FrmLyo.Controls.Add(Me.StrLbl, 0, 0)
    Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
    Me.FrmLyo.Name = "FrmLyo"
    Me.FrmLyo.RowCount = 6
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.FrmLyo.Size = New System.Drawing.Size(257, 200)
    '
    'TxtStr
    '
    Me.TxtStr.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.FrmLyo.SetColumnSpan(Me.TxtStr, 3)
    Me.TxtStr.Location = New System.Drawing.Point(55, 3)
    Me.TxtStr.MaxLength = 8092
    Me.TxtStr.Multiline = True
    Me.TxtStr.Name = "TxtStr"
    Me.TxtStr.Size = New System.Drawing.Size(199, 55)
    '
    'SpcLab
    '
    Me.SpcLab.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.SpcLab.AutoSize = True
    Me.SpcLab.Location = New System.Drawing.Point(130, 94)
    Me.SpcLab.Name = "SpcLab"
    Me.SpcLab.Size = New System.Drawing.Size(49, 13)
    Me.SpcLab.Text = "Spacing:"
    Me.SpcLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'Label3
    '
    Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(17, 68)
    Me.Label3.Margin = New System.Windows.Forms.Padding(3, 0, 2, 0)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(33, 13)
    Me.Label3.Text = "Style:"
    Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'SpcFac
    '
    Me.SpcFac.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.SpcFac.DecimalPlaces = 3
    Me.SpcFac.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
    Me.SpcFac.Location = New System.Drawing.Point(185, 91)
    Me.SpcFac.Maximum = New Decimal(New Integer() {1000000, 0, 0, 196608})
    Me.SpcFac.Name = "SpcFac"
    Me.SpcFac.Size = New System.Drawing.Size(69, 20)
    Me.SpcFac.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.SpcFac.Value = New Decimal(New Integer() {5, 0, 0, 65536})
    '
    'VerLab
    '
    Me.VerLab.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.VerLab.AutoSize = True
    Me.VerLab.Location = New System.Drawing.Point(141, 121)
    Me.VerLab.Name = "VerLab"
    Me.VerLab.Size = New System.Drawing.Size(38, 13)
    Me.VerLab.Text = "Offset:"
    Me.VerLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'VerOfs
    '
    Me.VerOfs.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.VerOfs.DecimalPlaces = 3
    Me.VerOfs.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
    Me.VerOfs.Location = New System.Drawing.Point(185, 117)
    Me.VerOfs.Maximum = New Decimal(New Integer() {1000000, 0, 0, 196608})
    Me.VerOfs.Name = "VerOfs"
    Me.VerOfs.Size = New System.Drawing.Size(69, 20)
    Me.VerOfs.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.VerOfs.Value = New Decimal(New Integer() {5, 0, 0, 65536})
    '
    'TxtHgt
    '
    Me.TxtHgt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TxtHgt.DecimalPlaces = 3
    Me.TxtHgt.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
    Me.TxtHgt.Location = New System.Drawing.Point(55, 91)
    Me.TxtHgt.Maximum = New Decimal(New Integer() {50000, 0, 0, 65536})
    Me.TxtHgt.Name = "TxtHgt"
    Me.TxtHgt.Size = New System.Drawing.Size(69, 20)
    Me.TxtHgt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.TxtHgt.Value = New Decimal(New Integer() {5, 0, 0, 65536})
    '
    'HgtLbl
    '
    Me.HgtLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.HgtLbl.AutoSize = True
    Me.HgtLbl.Location = New System.Drawing.Point(9, 94)
    Me.HgtLbl.Margin = New System.Windows.Forms.Padding(3, 0, 2, 0)
    Me.HgtLbl.Name = "HgtLbl"
    Me.HgtLbl.Size = New System.Drawing.Size(41, 13)
    Me.HgtLbl.Text = "Height:"
    Me.HgtLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'TxtSty
    '
    Me.TxtSty.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.FrmLyo.SetColumnSpan(Me.TxtSty, 3)
    Me.TxtSty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.TxtSty.FormattingEnabled = True
    Me.TxtSty.Location = New System.Drawing.Point(55, 64)
    Me.TxtSty.Name = "TxtSty"
    Me.TxtSty.Size = New System.Drawing.Size(199, 21)
    Me.TxtSty.Sorted = True
    '
    'LinPos
    '
    Me.LinPos.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.LinPos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.LinPos.FormattingEnabled = True
    Me.LinPos.Items.AddRange(New Object() {"Top", "Bottom"})
    Me.LinPos.Location = New System.Drawing.Point(55, 117)
    Me.LinPos.Name = "LinPos"
    Me.LinPos.Size = New System.Drawing.Size(69, 21)
    '
    'Label1
    '
    Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(3, 121)
    Me.Label1.Margin = New System.Windows.Forms.Padding(3, 0, 2, 0)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(47, 13)
    Me.Label1.Text = "Position:"
    Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'TxtRev
    '
    Me.TxtRev.AutoSize = True
    Me.FrmLyo.SetColumnSpan(Me.TxtRev, 3)
    Me.TxtRev.Location = New System.Drawing.Point(55, 144)
    Me.TxtRev.Name = "TxtRev"
    Me.TxtRev.Size = New System.Drawing.Size(199, 18)
    Me.TxtRev.Text = "Reverse Text (Normal = Figure Path)"
    '
    'StrLbl
    '
    Me.StrLbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.StrLbl.AutoSize = True
    Me.StrLbl.Location = New System.Drawing.Point(3, 6)
    Me.StrLbl.Margin = New System.Windows.Forms.Padding(3, 6, 2, 0)
    Me.StrLbl.Name = "StrLbl"
    Me.StrLbl.Size = New System.Drawing.Size(47, 13)
    Me.StrLbl.Text = "Content:"
    Me.StrLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'DrwTxtAlongForm
    '
    Me.AcceptButton = Me.Accept
    Me.CancelButton = Me.Cancel
    Me.ClientSize = New System.Drawing.Size(263, 206)
    Me.Controls.Add(Me.FrmLyo)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.MinimumSize = New System.Drawing.Size(260, 240)
    Me.Name = "DrwTxtAlongForm"
    Me.Padding = New System.Windows.Forms.Padding(3)
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Label Properties"
    Me.BtnLyo.ResumeLayout(False)
    Me.FrmLyo.ResumeLayout(False)
    Me.FrmLyo.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents ShoHlp As System.Windows.Forms.Button
  Friend WithEvents Accept As System.Windows.Forms.Button
  Friend WithEvents Cancel As System.Windows.Forms.Button
  Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents StrLbl As System.Windows.Forms.Label
  Friend WithEvents TxtStr As System.Windows.Forms.TextBox
  Friend WithEvents HgtLbl As System.Windows.Forms.Label
  Friend WithEvents SpcLab As System.Windows.Forms.Label
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents TxtHgt As System.Windows.Forms.NumericUpDown
  Friend WithEvents SpcFac As System.Windows.Forms.NumericUpDown
  Friend WithEvents VerLab As System.Windows.Forms.Label
  Friend WithEvents VerOfs As System.Windows.Forms.NumericUpDown
  Friend WithEvents TxtSty As System.Windows.Forms.ComboBox
  Friend WithEvents LinPos As System.Windows.Forms.ComboBox
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents TxtRev As System.Windows.Forms.CheckBox
End Class
