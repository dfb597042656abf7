<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrjAltSysSet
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
        Me.SysFrm = New System.Windows.Forms.GroupBox()
        Me.SysLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SysDes = New System.Windows.Forms.Label()
        Me.SysAli = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SrcLbl = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SysNam = New System.Windows.Forms.TextBox()
        Me.SrcSel = New System.Windows.Forms.Button()
        Me.UniLab = New System.Windows.Forms.Label()
        Me.SysUni = New System.Windows.Forms.Label()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.SphFrm = New System.Windows.Forms.GroupBox()
        Me.SphTpl = New System.Windows.Forms.TextBox()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ResPrm = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TplLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.OthFrm = New System.Windows.Forms.GroupBox()
        Me.OthLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.DecLbl = New System.Windows.Forms.Label()
        Me.DecFld = New System.Windows.Forms.NumericUpDown()
        Me.PlnFrm = New System.Windows.Forms.GroupBox()
        Me.PlnTpl = New System.Windows.Forms.TextBox()
        Me.SysFrm.SuspendLayout
        Me.SysLyo.SuspendLayout
        Me.SphFrm.SuspendLayout
        Me.BtnLyo.SuspendLayout
        Me.FrmLyo.SuspendLayout
        Me.TplLyo.SuspendLayout
        Me.OthFrm.SuspendLayout
        Me.OthLyo.SuspendLayout
        Me.PlnFrm.SuspendLayout
        Me.SuspendLayout
        '
        'SysFrm
        '
        Me.SysFrm.Controls.Add(Me.SysLyo)
        Me.SysFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SysFrm.Location = New System.Drawing.Point(3, 3)
        Me.SysFrm.Name = "SysFrm"
        Me.SysFrm.Size = New System.Drawing.Size(376, 84)
        Me.SysFrm.Text = "System Selection"
        '
        'SysLyo
        '
        Me.SysLyo.ColumnCount = 7
        Me.SysLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SysLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.SysLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SysLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SysLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SysLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SysLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SysLyo.Controls.Add(Me.SysDes, 1, 1)
        Me.SysLyo.Controls.Add(Me.SysAli, 4, 0)
        Me.SysLyo.Controls.Add(Me.Label1, 0, 1)
        Me.SysLyo.Controls.Add(Me.SrcLbl, 0, 0)
        Me.SysLyo.Controls.Add(Me.Label4, 3, 0)
        Me.SysLyo.Controls.Add(Me.SysNam, 1, 0)
        Me.SysLyo.Controls.Add(Me.SrcSel, 2, 0)
        Me.SysLyo.Controls.Add(Me.UniLab, 5, 0)
        Me.SysLyo.Controls.Add(Me.SysUni, 6, 0)
        Me.SysLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SysLyo.Location = New System.Drawing.Point(3, 16)
        Me.SysLyo.Name = "SysLyo"
        Me.SysLyo.RowCount = 2
        Me.SysLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SysLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.SysLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20!))
        Me.SysLyo.Size = New System.Drawing.Size(370, 65)
        '
        'SysDes
        '
        Me.SysDes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top  _
                    Or System.Windows.Forms.AnchorStyles.Bottom)  _
                    Or System.Windows.Forms.AnchorStyles.Left)  _
                    Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.SysDes.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SysLyo.SetColumnSpan(Me.SysDes, 6)
        Me.SysDes.Location = New System.Drawing.Point(69, 29)
        Me.SysDes.Margin = New System.Windows.Forms.Padding(3)
        Me.SysDes.Name = "SysDes"
        Me.SysDes.Size = New System.Drawing.Size(298, 33)
        '
        'SysAli
        '
        Me.SysAli.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.SysAli.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SysAli.Location = New System.Drawing.Point(228, 3)
        Me.SysAli.Name = "SysAli"
        Me.SysAli.Size = New System.Drawing.Size(48, 20)
        Me.SysAli.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(3, 29)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.Text = "Description:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SrcLbl
        '
        Me.SrcLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.SrcLbl.AutoSize = true
        Me.SrcLbl.Location = New System.Drawing.Point(22, 6)
        Me.SrcLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.SrcLbl.Name = "SrcLbl"
        Me.SrcLbl.Size = New System.Drawing.Size(44, 13)
        Me.SrcLbl.Text = "System:"
        Me.SrcLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = true
        Me.Label4.Location = New System.Drawing.Point(186, 6)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 13)
        Me.Label4.Text = "EPSG:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SysNam
        '
        Me.SysNam.AcceptsReturn = true
        Me.SysNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.SysNam.BackColor = System.Drawing.SystemColors.Window
        Me.SysNam.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SysNam.Location = New System.Drawing.Point(69, 3)
        Me.SysNam.MaxLength = 0
        Me.SysNam.Name = "SysNam"
        Me.SysNam.Size = New System.Drawing.Size(81, 20)
        '
        'SrcSel
        '
        Me.SrcSel.Location = New System.Drawing.Point(156, 3)
        Me.SrcSel.Name = "SrcSel"
        Me.SrcSel.Size = New System.Drawing.Size(24, 20)
        Me.SrcSel.Text = "..."
        '
        'UniLab
        '
        Me.UniLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.UniLab.AutoSize = true
        Me.UniLab.Location = New System.Drawing.Point(282, 6)
        Me.UniLab.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.UniLab.Name = "UniLab"
        Me.UniLab.Size = New System.Drawing.Size(34, 13)
        Me.UniLab.Text = "Units:"
        Me.UniLab.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SysUni
        '
        Me.SysUni.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.SysUni.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SysUni.Location = New System.Drawing.Point(319, 3)
        Me.SysUni.Name = "SysUni"
        Me.SysUni.Size = New System.Drawing.Size(48, 20)
        Me.SysUni.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Accept
        '
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(66, 27)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(75, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(66, 27)
        Me.Cancel.Text = "Cancel"
        '
        'ShoHlp
        '
        Me.ShoHlp.Location = New System.Drawing.Point(219, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(66, 27)
        Me.ShoHlp.Text = "Help ..."
        '
        'SphFrm
        '
        Me.SphFrm.Controls.Add(Me.SphTpl)
        Me.SphFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SphFrm.Location = New System.Drawing.Point(3, 3)
        Me.SphFrm.Name = "SphFrm"
        Me.SphFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.SphFrm.Size = New System.Drawing.Size(121, 84)
        Me.SphFrm.Text = "Spherical Template"
        '
        'SphTpl
        '
        Me.SphTpl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SphTpl.Location = New System.Drawing.Point(6, 16)
        Me.SphTpl.Multiline = true
        Me.SphTpl.Name = "SphTpl"
        Me.SphTpl.Size = New System.Drawing.Size(109, 62)
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLyo.AutoSize = true
        Me.BtnLyo.ColumnCount = 4
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25!))
        Me.BtnLyo.Controls.Add(Me.ResPrm, 2, 0)
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 3, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(47, 180)
        Me.BtnLyo.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.BtnLyo.Size = New System.Drawing.Size(288, 33)
        '
        'ResPrm
        '
        Me.ResPrm.Location = New System.Drawing.Point(147, 3)
        Me.ResPrm.Name = "ResPrm"
        Me.ResPrm.Size = New System.Drawing.Size(66, 27)
        Me.ResPrm.Text = "Reset"
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 125!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.SysFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.TplLyo, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 90!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(382, 216)
        '
        'TplLyo
        '
        Me.TplLyo.ColumnCount = 3
        Me.TplLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TplLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TplLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TplLyo.Controls.Add(Me.OthFrm, 2, 0)
        Me.TplLyo.Controls.Add(Me.PlnFrm, 1, 0)
        Me.TplLyo.Controls.Add(Me.SphFrm, 0, 0)
        Me.TplLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TplLyo.Location = New System.Drawing.Point(0, 90)
        Me.TplLyo.Margin = New System.Windows.Forms.Padding(0)
        Me.TplLyo.Name = "TplLyo"
        Me.TplLyo.RowCount = 1
        Me.TplLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.TplLyo.Size = New System.Drawing.Size(382, 90)
        '
        'OthFrm
        '
        Me.OthFrm.Controls.Add(Me.OthLyo)
        Me.OthFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OthFrm.Location = New System.Drawing.Point(257, 3)
        Me.OthFrm.Name = "OthFrm"
        Me.OthFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.OthFrm.Size = New System.Drawing.Size(122, 84)
        Me.OthFrm.Text = "Other"
        '
        'OthLyo
        '
        Me.OthLyo.AutoSize = true
        Me.OthLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OthLyo.ColumnCount = 2
        Me.OthLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OthLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.OthLyo.Controls.Add(Me.DecLbl, 0, 0)
        Me.OthLyo.Controls.Add(Me.DecFld, 1, 0)
        Me.OthLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OthLyo.Location = New System.Drawing.Point(6, 16)
        Me.OthLyo.Name = "OthLyo"
        Me.OthLyo.RowCount = 2
        Me.OthLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OthLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.OthLyo.Size = New System.Drawing.Size(110, 62)
        '
        'DecLbl
        '
        Me.DecLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DecLbl.AutoSize = true
        Me.DecLbl.Location = New System.Drawing.Point(3, 6)
        Me.DecLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.DecLbl.Name = "DecLbl"
        Me.DecLbl.Size = New System.Drawing.Size(53, 13)
        Me.DecLbl.Text = "Decimals:"
        Me.DecLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'DecFld
        '
        Me.DecFld.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.DecFld.AutoSize = true
        Me.DecFld.Location = New System.Drawing.Point(59, 3)
        Me.DecFld.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.DecFld.Name = "DecFld"
        Me.DecFld.Size = New System.Drawing.Size(48, 20)
        '
        'PlnFrm
        '
        Me.PlnFrm.Controls.Add(Me.PlnTpl)
        Me.PlnFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlnFrm.Location = New System.Drawing.Point(130, 3)
        Me.PlnFrm.Name = "PlnFrm"
        Me.PlnFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.PlnFrm.Size = New System.Drawing.Size(121, 84)
        Me.PlnFrm.Text = "Planar Template"
        '
        'PlnTpl
        '
        Me.PlnTpl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlnTpl.Location = New System.Drawing.Point(6, 16)
        Me.PlnTpl.Multiline = true
        Me.PlnTpl.Name = "PlnTpl"
        Me.PlnTpl.Size = New System.Drawing.Size(109, 62)
        '
        'PrjAltSysSet
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(388, 216)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.MinimumSize = New System.Drawing.Size(200, 200)
        Me.Name = "PrjAltSysSet"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ShowIcon = false
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Alternate Coordinate Options"
        Me.SysFrm.ResumeLayout(false)
        Me.SysLyo.ResumeLayout(false)
        Me.SysLyo.PerformLayout
        Me.SphFrm.ResumeLayout(false)
        Me.SphFrm.PerformLayout
        Me.BtnLyo.ResumeLayout(false)
        Me.FrmLyo.ResumeLayout(false)
        Me.FrmLyo.PerformLayout
        Me.TplLyo.ResumeLayout(false)
        Me.OthFrm.ResumeLayout(false)
        Me.OthFrm.PerformLayout
        Me.OthLyo.ResumeLayout(false)
        Me.OthLyo.PerformLayout
        Me.PlnFrm.ResumeLayout(false)
        Me.PlnFrm.PerformLayout
        Me.ResumeLayout(false)

End Sub
    Public WithEvents SysFrm As System.Windows.Forms.GroupBox
    Public WithEvents SrcLbl As System.Windows.Forms.Label
    Public WithEvents SysNam As System.Windows.Forms.TextBox
    Public WithEvents SrcSel As System.Windows.Forms.Button
    Public WithEvents SysDes As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents SphFrm As System.Windows.Forms.GroupBox
    Public WithEvents SysAli As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents SysLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents UniLab As System.Windows.Forms.Label
    Public WithEvents SysUni As System.Windows.Forms.Label
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SphTpl As System.Windows.Forms.TextBox
    Friend WithEvents TplLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PlnFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PlnTpl As System.Windows.Forms.TextBox
    Public WithEvents ResPrm As System.Windows.Forms.Button
    Friend WithEvents OthFrm As System.Windows.Forms.GroupBox
    Friend WithEvents OthLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents DecLbl As System.Windows.Forms.Label
    Friend WithEvents DecFld As System.Windows.Forms.NumericUpDown

End Class
