<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PipSetReference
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
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel
        Me.Accept = New System.Windows.Forms.Button
        Me.Cancel = New System.Windows.Forms.Button
        Me.ShoHlp = New System.Windows.Forms.Button
        Me.RgtLyo = New System.Windows.Forms.TableLayoutPanel
        Me.SurFrm = New System.Windows.Forms.GroupBox
        Me.SurLyo = New System.Windows.Forms.TableLayoutPanel
        Me.SurPik = New System.Windows.Forms.Button
        Me.SurDes = New System.Windows.Forms.TextBox
        Me.SurPan = New System.Windows.Forms.Panel
        Me.SurLst = New System.Windows.Forms.ListBox
        Me.AliFrm = New System.Windows.Forms.GroupBox
        Me.AliLyo = New System.Windows.Forms.TableLayoutPanel
        Me.AliPik = New System.Windows.Forms.Button
        Me.AliDes = New System.Windows.Forms.TextBox
        Me.AliPan = New System.Windows.Forms.Panel
        Me.AliLst = New System.Windows.Forms.ListBox
        Me.LftLyo = New System.Windows.Forms.TableLayoutPanel
        Me.OptFrm = New System.Windows.Forms.GroupBox
        Me.OptLyo = New System.Windows.Forms.TableLayoutPanel
        Me.StrLbl = New System.Windows.Forms.CheckBox
        Me.PipLbl = New System.Windows.Forms.CheckBox
        Me.NetFrm = New System.Windows.Forms.GroupBox
        Me.NetLyo = New System.Windows.Forms.TableLayoutPanel
        Me.NetPik = New System.Windows.Forms.Button
        Me.NetDes = New System.Windows.Forms.TextBox
        Me.NetPan = New System.Windows.Forms.Panel
        Me.NetLst = New System.Windows.Forms.ListBox
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.RgtLyo.SuspendLayout()
        Me.SurFrm.SuspendLayout()
        Me.SurLyo.SuspendLayout()
        Me.SurPan.SuspendLayout()
        Me.AliFrm.SuspendLayout()
        Me.AliLyo.SuspendLayout()
        Me.AliPan.SuspendLayout()
        Me.LftLyo.SuspendLayout()
        Me.OptFrm.SuspendLayout()
        Me.OptLyo.SuspendLayout()
        Me.NetFrm.SuspendLayout()
        Me.NetLyo.SuspendLayout()
        Me.NetPan.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.RgtLyo, 1, 0)
        Me.FrmLyo.Controls.Add(Me.LftLyo, 0, 0)
        Me.FrmLyo.Location = New System.Drawing.Point(0, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(397, 448)
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnLyo.ColumnCount = 3
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(94, 415)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(208, 30)
        '
        'Accept
        '
        Me.Accept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.AutoSize = True
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(63, 24)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.AutoSize = True
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(72, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(63, 24)
        Me.Cancel.Text = "Cancel"
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.AutoSize = True
        Me.ShoHlp.Location = New System.Drawing.Point(141, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(64, 24)
        Me.ShoHlp.Text = "Help ..."
        '
        'RgtLyo
        '
        Me.RgtLyo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RgtLyo.ColumnCount = 1
        Me.RgtLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.RgtLyo.Controls.Add(Me.SurFrm, 0, 1)
        Me.RgtLyo.Controls.Add(Me.AliFrm, 0, 0)
        Me.RgtLyo.Location = New System.Drawing.Point(198, 0)
        Me.RgtLyo.Margin = New System.Windows.Forms.Padding(0)
        Me.RgtLyo.Name = "RgtLyo"
        Me.RgtLyo.RowCount = 2
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.RgtLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.RgtLyo.Size = New System.Drawing.Size(199, 412)
        '
        'SurFrm
        '
        Me.SurFrm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SurFrm.Controls.Add(Me.SurLyo)
        Me.SurFrm.Location = New System.Drawing.Point(3, 209)
        Me.SurFrm.Name = "SurFrm"
        Me.SurFrm.Size = New System.Drawing.Size(193, 200)
        Me.SurFrm.Text = "Surfaces"
        '
        'SurLyo
        '
        Me.SurLyo.ColumnCount = 2
        Me.SurLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SurLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.SurLyo.Controls.Add(Me.SurPik, 1, 0)
        Me.SurLyo.Controls.Add(Me.SurDes, 0, 2)
        Me.SurLyo.Controls.Add(Me.SurPan, 0, 0)
        Me.SurLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SurLyo.Location = New System.Drawing.Point(3, 16)
        Me.SurLyo.Name = "SurLyo"
        Me.SurLyo.RowCount = 3
        Me.SurLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.SurLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SurLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.SurLyo.Size = New System.Drawing.Size(187, 181)
        '
        'SurPik
        '
        Me.SurPik.Location = New System.Drawing.Point(163, 3)
        Me.SurPik.Name = "SurPik"
        Me.SurPik.Size = New System.Drawing.Size(21, 21)
        Me.SurPik.Text = "<"
        '
        'SurDes
        '
        Me.SurDes.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SurDes.Location = New System.Drawing.Point(3, 158)
        Me.SurDes.Name = "SurDes"
        Me.SurDes.ReadOnly = True
        Me.SurDes.Size = New System.Drawing.Size(154, 20)
        '
        'SurPan
        '
        Me.SurPan.BackColor = System.Drawing.SystemColors.Window
        Me.SurPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SurPan.Controls.Add(Me.SurLst)
        Me.SurPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SurPan.Location = New System.Drawing.Point(3, 3)
        Me.SurPan.Name = "SurPan"
        Me.SurLyo.SetRowSpan(Me.SurPan, 2)
        Me.SurPan.Size = New System.Drawing.Size(154, 149)
        '
        'SurLst
        '
        Me.SurLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SurLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SurLst.FormattingEnabled = True
        Me.SurLst.Location = New System.Drawing.Point(0, 0)
        Me.SurLst.Name = "SurLst"
        Me.SurLst.Size = New System.Drawing.Size(150, 145)
        '
        'AliFrm
        '
        Me.AliFrm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AliFrm.Controls.Add(Me.AliLyo)
        Me.AliFrm.Location = New System.Drawing.Point(3, 3)
        Me.AliFrm.Name = "AliFrm"
        Me.AliFrm.Size = New System.Drawing.Size(193, 200)
        Me.AliFrm.Text = "Alignments"
        '
        'AliLyo
        '
        Me.AliLyo.ColumnCount = 2
        Me.AliLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.AliLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.AliLyo.Controls.Add(Me.AliPik, 1, 0)
        Me.AliLyo.Controls.Add(Me.AliDes, 0, 2)
        Me.AliLyo.Controls.Add(Me.AliPan, 0, 0)
        Me.AliLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AliLyo.Location = New System.Drawing.Point(3, 16)
        Me.AliLyo.Name = "AliLyo"
        Me.AliLyo.RowCount = 3
        Me.AliLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.AliLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.AliLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.AliLyo.Size = New System.Drawing.Size(187, 181)
        '
        'AliPik
        '
        Me.AliPik.Location = New System.Drawing.Point(163, 3)
        Me.AliPik.Name = "AliPik"
        Me.AliPik.Size = New System.Drawing.Size(21, 21)
        Me.AliPik.Text = "<"
        '
        'AliDes
        '
        Me.AliDes.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AliDes.Location = New System.Drawing.Point(3, 158)
        Me.AliDes.Name = "AliDes"
        Me.AliDes.ReadOnly = True
        Me.AliDes.Size = New System.Drawing.Size(154, 20)
        '
        'AliPan
        '
        Me.AliPan.BackColor = System.Drawing.SystemColors.Window
        Me.AliPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.AliPan.Controls.Add(Me.AliLst)
        Me.AliPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AliPan.Location = New System.Drawing.Point(3, 3)
        Me.AliPan.Name = "AliPan"
        Me.AliLyo.SetRowSpan(Me.AliPan, 2)
        Me.AliPan.Size = New System.Drawing.Size(154, 149)
        '
        'AliLst
        '
        Me.AliLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.AliLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AliLst.FormattingEnabled = True
        Me.AliLst.Location = New System.Drawing.Point(0, 0)
        Me.AliLst.Name = "AliLst"
        Me.AliLst.Size = New System.Drawing.Size(150, 145)
        '
        'LftLyo
        '
        Me.LftLyo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LftLyo.ColumnCount = 1
        Me.LftLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LftLyo.Controls.Add(Me.OptFrm, 0, 1)
        Me.LftLyo.Controls.Add(Me.NetFrm, 0, 0)
        Me.LftLyo.Location = New System.Drawing.Point(0, 0)
        Me.LftLyo.Margin = New System.Windows.Forms.Padding(0)
        Me.LftLyo.Name = "LftLyo"
        Me.LftLyo.RowCount = 2
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LftLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.LftLyo.Size = New System.Drawing.Size(198, 412)
        '
        'OptFrm
        '
        Me.OptFrm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OptFrm.AutoSize = True
        Me.OptFrm.Controls.Add(Me.OptLyo)
        Me.OptFrm.Location = New System.Drawing.Point(3, 354)
        Me.OptFrm.Name = "OptFrm"
        Me.OptFrm.Size = New System.Drawing.Size(192, 55)
        Me.OptFrm.Text = "Options"
        '
        'OptLyo
        '
        Me.OptLyo.AutoSize = True
        Me.OptLyo.ColumnCount = 1
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OptLyo.Controls.Add(Me.StrLbl, 0, 1)
        Me.OptLyo.Controls.Add(Me.PipLbl, 0, 0)
        Me.OptLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptLyo.Location = New System.Drawing.Point(3, 16)
        Me.OptLyo.Name = "OptLyo"
        Me.OptLyo.RowCount = 2
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.OptLyo.Size = New System.Drawing.Size(186, 36)
        '
        'StrLbl
        '
        Me.StrLbl.AutoSize = True
        Me.StrLbl.Checked = True
        Me.StrLbl.CheckState = System.Windows.Forms.CheckState.Checked
        Me.StrLbl.Location = New System.Drawing.Point(3, 18)
        Me.StrLbl.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.StrLbl.Name = "StrLbl"
        Me.StrLbl.Size = New System.Drawing.Size(147, 18)
        Me.StrLbl.Text = "Update Structure Labels"
        '
        'PipLbl
        '
        Me.PipLbl.AutoSize = True
        Me.PipLbl.Location = New System.Drawing.Point(3, 0)
        Me.PipLbl.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.PipLbl.Name = "PipLbl"
        Me.PipLbl.Size = New System.Drawing.Size(125, 18)
        Me.PipLbl.Text = "Update Pipe Labels"
        '
        'NetFrm
        '
        Me.NetFrm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NetFrm.Controls.Add(Me.NetLyo)
        Me.NetFrm.Location = New System.Drawing.Point(3, 3)
        Me.NetFrm.Name = "NetFrm"
        Me.NetFrm.Size = New System.Drawing.Size(192, 345)
        Me.NetFrm.Text = "Network"
        '
        'NetLyo
        '
        Me.NetLyo.ColumnCount = 2
        Me.NetLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.NetLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.NetLyo.Controls.Add(Me.NetPik, 1, 0)
        Me.NetLyo.Controls.Add(Me.NetDes, 0, 2)
        Me.NetLyo.Controls.Add(Me.NetPan, 0, 0)
        Me.NetLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NetLyo.Location = New System.Drawing.Point(3, 16)
        Me.NetLyo.Name = "NetLyo"
        Me.NetLyo.RowCount = 3
        Me.NetLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.NetLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.NetLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.NetLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.NetLyo.Size = New System.Drawing.Size(186, 326)
        '
        'NetPik
        '
        Me.NetPik.Location = New System.Drawing.Point(162, 3)
        Me.NetPik.Name = "NetPik"
        Me.NetPik.Size = New System.Drawing.Size(21, 21)
        Me.NetPik.Text = "<"
        '
        'NetDes
        '
        Me.NetDes.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NetDes.Location = New System.Drawing.Point(3, 303)
        Me.NetDes.Name = "NetDes"
        Me.NetDes.ReadOnly = True
        Me.NetDes.Size = New System.Drawing.Size(153, 20)
        '
        'NetPan
        '
        Me.NetPan.BackColor = System.Drawing.SystemColors.Window
        Me.NetPan.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.NetPan.Controls.Add(Me.NetLst)
        Me.NetPan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NetPan.Location = New System.Drawing.Point(3, 3)
        Me.NetPan.Name = "NetPan"
        Me.NetLyo.SetRowSpan(Me.NetPan, 2)
        Me.NetPan.Size = New System.Drawing.Size(153, 294)
        '
        'NetLst
        '
        Me.NetLst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.NetLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NetLst.FormattingEnabled = True
        Me.NetLst.Location = New System.Drawing.Point(0, 0)
        Me.NetLst.Name = "NetLst"
        Me.NetLst.Size = New System.Drawing.Size(149, 290)
        '
        'PipSetReference
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(403, 451)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(340, 265)
        Me.Name = "PipNetReference"
        Me.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Pipe Network References"
        Me.FrmLyo.ResumeLayout(False)
        Me.BtnLyo.ResumeLayout(False)
        Me.BtnLyo.PerformLayout()
        Me.RgtLyo.ResumeLayout(False)
        Me.SurFrm.ResumeLayout(False)
        Me.SurLyo.ResumeLayout(False)
        Me.SurLyo.PerformLayout()
        Me.SurPan.ResumeLayout(False)
        Me.AliFrm.ResumeLayout(False)
        Me.AliLyo.ResumeLayout(False)
        Me.AliLyo.PerformLayout()
        Me.AliPan.ResumeLayout(False)
        Me.LftLyo.ResumeLayout(False)
        Me.LftLyo.PerformLayout()
        Me.OptFrm.ResumeLayout(False)
        Me.OptFrm.PerformLayout()
        Me.OptLyo.ResumeLayout(False)
        Me.OptLyo.PerformLayout()
        Me.NetFrm.ResumeLayout(False)
        Me.NetLyo.ResumeLayout(False)
        Me.NetLyo.PerformLayout()
        Me.NetPan.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents NetFrm As System.Windows.Forms.GroupBox
    Friend WithEvents NetLst As System.Windows.Forms.ListBox
    Friend WithEvents NetLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents NetPik As System.Windows.Forms.Button
    Friend WithEvents NetDes As System.Windows.Forms.TextBox
    Friend WithEvents AliFrm As System.Windows.Forms.GroupBox
    Friend WithEvents AliLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents AliLst As System.Windows.Forms.ListBox
    Friend WithEvents AliPik As System.Windows.Forms.Button
    Friend WithEvents AliDes As System.Windows.Forms.TextBox
    Friend WithEvents SurFrm As System.Windows.Forms.GroupBox
    Friend WithEvents SurLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SurLst As System.Windows.Forms.ListBox
    Friend WithEvents SurPik As System.Windows.Forms.Button
    Friend WithEvents SurDes As System.Windows.Forms.TextBox
    Friend WithEvents NetPan As System.Windows.Forms.Panel
    Friend WithEvents AliPan As System.Windows.Forms.Panel
    Friend WithEvents SurPan As System.Windows.Forms.Panel
    Public WithEvents OptFrm As System.Windows.Forms.GroupBox
    Friend WithEvents OptLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents StrLbl As System.Windows.Forms.CheckBox
    Public WithEvents PipLbl As System.Windows.Forms.CheckBox
    Friend WithEvents RgtLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LftLyo As System.Windows.Forms.TableLayoutPanel
End Class
