<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MapExport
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
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ObjFrm = New System.Windows.Forms.GroupBox()
        Me.ObjLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ObjSel = New System.Windows.Forms.Button()
        Me.ObjRes = New System.Windows.Forms.Label()
        Me.OutFrm = New System.Windows.Forms.GroupBox()
        Me.OutLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.OptShp = New System.Windows.Forms.RadioButton()
        Me.TarSel = New System.Windows.Forms.Button()
        Me.OptOth = New System.Windows.Forms.RadioButton()
        Me.ShpPth = New System.Windows.Forms.TextBox()
        Me.TarFil = New System.Windows.Forms.TextBox()
        Me.ShpLb1 = New System.Windows.Forms.Label()
        Me.TarLbl = New System.Windows.Forms.Label()
        Me.ShpSel = New System.Windows.Forms.Button()
        Me.ShpLb2 = New System.Windows.Forms.Label()
        Me.ShpBas = New System.Windows.Forms.TextBox()
        Me.ShpLb3 = New System.Windows.Forms.Label()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ObjFrm.SuspendLayout()
        Me.ObjLyo.SuspendLayout()
        Me.OutFrm.SuspendLayout()
        Me.OutLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.Location = New System.Drawing.Point(147, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(66, 24)
        Me.ShoHlp.Text = "Help ..."
        '
        'Accept
        '
        Me.Accept.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.Accept.AutoSize = True
        Me.Accept.Enabled = False
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(66, 24)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(75, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(66, 24)
        Me.Cancel.Text = "Cancel"
        '
        'ObjFrm
        '
        Me.ObjFrm.AutoSize = True
        Me.ObjFrm.Controls.Add(Me.ObjLyo)
        Me.ObjFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ObjFrm.Location = New System.Drawing.Point(3, 3)
        Me.ObjFrm.Name = "ObjFrm"
        Me.ObjFrm.Size = New System.Drawing.Size(332, 48)
        Me.ObjFrm.Text = "Objects"
        '
        'ObjLyo
        '
        Me.ObjLyo.AutoSize = True
        Me.ObjLyo.ColumnCount = 2
        Me.ObjLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ObjLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ObjLyo.Controls.Add(Me.ObjSel, 0, 0)
        Me.ObjLyo.Controls.Add(Me.ObjRes, 1, 0)
        Me.ObjLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ObjLyo.Location = New System.Drawing.Point(3, 16)
        Me.ObjLyo.Name = "ObjLyo"
        Me.ObjLyo.RowCount = 1
        Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ObjLyo.Size = New System.Drawing.Size(326, 29)
        '
        'ObjSel
        '
        Me.ObjSel.AutoSize = True
        Me.ObjSel.Location = New System.Drawing.Point(3, 3)
        Me.ObjSel.Name = "ObjSel"
        Me.ObjSel.Size = New System.Drawing.Size(60, 23)
        Me.ObjSel.Text = "< Select"
        '
        'ObjRes
        '
        Me.ObjRes.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ObjRes.AutoSize = True
        Me.ObjRes.Location = New System.Drawing.Point(69, 8)
        Me.ObjRes.Name = "ObjRes"
        Me.ObjRes.Size = New System.Drawing.Size(103, 13)
        Me.ObjRes.Text = "(0) Objects Selected"
        '
        'OutFrm
        '
        Me.OutFrm.AutoSize = True
        Me.OutFrm.Controls.Add(Me.OutLyo)
        Me.OutFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OutFrm.Location = New System.Drawing.Point(3, 57)
        Me.OutFrm.Name = "OutFrm"
        Me.OutFrm.Size = New System.Drawing.Size(332, 172)
        Me.OutFrm.Text = "Output Option"
        '
        'OutLyo
        '
        Me.OutLyo.AutoSize = True
        Me.OutLyo.ColumnCount = 4
        Me.OutLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.OutLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OutLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OutLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OutLyo.Controls.Add(Me.OptShp, 0, 0)
        Me.OutLyo.Controls.Add(Me.TarSel, 3, 4)
        Me.OutLyo.Controls.Add(Me.OptOth, 0, 3)
        Me.OutLyo.Controls.Add(Me.ShpPth, 2, 1)
        Me.OutLyo.Controls.Add(Me.TarFil, 2, 4)
        Me.OutLyo.Controls.Add(Me.ShpLb1, 1, 1)
        Me.OutLyo.Controls.Add(Me.TarLbl, 1, 4)
        Me.OutLyo.Controls.Add(Me.ShpSel, 3, 1)
        Me.OutLyo.Controls.Add(Me.ShpLb2, 1, 2)
        Me.OutLyo.Controls.Add(Me.ShpBas, 2, 2)
        Me.OutLyo.Controls.Add(Me.ShpLb3, 3, 2)
        Me.OutLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OutLyo.Location = New System.Drawing.Point(3, 16)
        Me.OutLyo.Name = "OutLyo"
        Me.OutLyo.RowCount = 5
        Me.OutLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OutLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OutLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OutLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OutLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OutLyo.Size = New System.Drawing.Size(326, 153)
        '
        'OptShp
        '
        Me.OptShp.AutoSize = True
        Me.OutLyo.SetColumnSpan(Me.OptShp, 3)
        Me.OptShp.Location = New System.Drawing.Point(3, 3)
        Me.OptShp.Name = "OptShp"
        Me.OptShp.Size = New System.Drawing.Size(103, 17)
        Me.OptShp.Text = "ESRI Shape File"
        '
        'TarSel
        '
        Me.TarSel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarSel.Location = New System.Drawing.Point(256, 102)
        Me.TarSel.Name = "TarSel"
        Me.TarSel.Size = New System.Drawing.Size(67, 21)
        Me.TarSel.Text = "Select ..."
        '
        'OptOth
        '
        Me.OptOth.AutoSize = True
        Me.OutLyo.SetColumnSpan(Me.OptOth, 3)
        Me.OptOth.Location = New System.Drawing.Point(3, 79)
        Me.OptOth.Name = "OptOth"
        Me.OptOth.Size = New System.Drawing.Size(91, 17)
        Me.OptOth.Text = "Other Formats"
        '
        'ShpPth
        '
        Me.ShpPth.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShpPth.Location = New System.Drawing.Point(63, 26)
        Me.ShpPth.Name = "ShpPth"
        Me.ShpPth.ReadOnly = True
        Me.ShpPth.Size = New System.Drawing.Size(187, 20)
        '
        'TarFil
        '
        Me.TarFil.AcceptsReturn = True
        Me.TarFil.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarFil.BackColor = System.Drawing.SystemColors.Window
        Me.TarFil.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TarFil.Location = New System.Drawing.Point(63, 102)
        Me.TarFil.MaxLength = 0
        Me.TarFil.Multiline = True
        Me.TarFil.Name = "TarFil"
        Me.TarFil.ReadOnly = True
        Me.TarFil.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TarFil.Size = New System.Drawing.Size(187, 48)
        '
        'ShpLb1
        '
        Me.ShpLb1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ShpLb1.AutoSize = True
        Me.ShpLb1.Location = New System.Drawing.Point(25, 30)
        Me.ShpLb1.Name = "ShpLb1"
        Me.ShpLb1.Size = New System.Drawing.Size(32, 13)
        Me.ShpLb1.Text = "Path:"
        Me.ShpLb1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TarLbl
        '
        Me.TarLbl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarLbl.AutoSize = True
        Me.TarLbl.Location = New System.Drawing.Point(23, 102)
        Me.TarLbl.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.TarLbl.Name = "TarLbl"
        Me.TarLbl.Size = New System.Drawing.Size(34, 13)
        Me.TarLbl.Text = "File:"
        Me.TarLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ShpSel
        '
        Me.ShpSel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShpSel.Location = New System.Drawing.Point(256, 26)
        Me.ShpSel.Name = "ShpSel"
        Me.ShpSel.Size = New System.Drawing.Size(67, 21)
        Me.ShpSel.Text = "Select ..."
        '
        'ShpLb2
        '
        Me.ShpLb2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ShpLb2.AutoSize = True
        Me.ShpLb2.Location = New System.Drawing.Point(23, 56)
        Me.ShpLb2.Name = "ShpLb2"
        Me.ShpLb2.Size = New System.Drawing.Size(34, 13)
        Me.ShpLb2.Text = "Base:"
        Me.ShpLb2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ShpBas
        '
        Me.ShpBas.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShpBas.Location = New System.Drawing.Point(63, 53)
        Me.ShpBas.MaxLength = 5
        Me.ShpBas.Name = "ShpBas"
        Me.ShpBas.Size = New System.Drawing.Size(187, 20)
        '
        'ShpLb3
        '
        Me.ShpLb3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ShpLb3.AutoSize = True
        Me.ShpLb3.Location = New System.Drawing.Point(256, 56)
        Me.ShpLb3.Name = "ShpLb3"
        Me.ShpLb3.Size = New System.Drawing.Size(67, 13)
        Me.ShpLb3.Text = "(5 Char Max)"
        Me.ShpLb3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnLyo.AutoSize = True
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(61, 235)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(216, 30)
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.ObjFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.OutFrm, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(338, 268)
        '
        'MapExport
        '
        Me.AcceptButton = Me.Accept
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(344, 271)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 310)
        Me.Name = "MapExport"
        Me.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Map Export"
        Me.ObjFrm.ResumeLayout(False)
        Me.ObjFrm.PerformLayout()
        Me.ObjLyo.ResumeLayout(False)
        Me.ObjLyo.PerformLayout()
        Me.OutFrm.ResumeLayout(False)
        Me.OutFrm.PerformLayout()
        Me.OutLyo.ResumeLayout(False)
        Me.OutLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.BtnLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents ShoHlp As Button
    Public WithEvents Accept As Button
    Public WithEvents Cancel As Button
    Public WithEvents ObjFrm As GroupBox
    Public WithEvents ObjSel As Button
    Public WithEvents ObjRes As Label
    Public WithEvents OutFrm As GroupBox
    Public WithEvents TarFil As TextBox
    Public WithEvents TarSel As Button
    Friend WithEvents BtnLyo As TableLayoutPanel
    Friend WithEvents OptShp As RadioButton
    Friend WithEvents OptOth As RadioButton
    Friend WithEvents OutLyo As TableLayoutPanel
    Friend WithEvents ShpPth As TextBox
    Public WithEvents ShpLb1 As Label
    Public WithEvents TarLbl As Label
    Public WithEvents ShpSel As Button
    Public WithEvents ShpLb2 As Label
    Friend WithEvents ShpBas As TextBox
    Public WithEvents ShpLb3 As Label
    Friend WithEvents ObjLyo As TableLayoutPanel
    Friend WithEvents FrmLyo As TableLayoutPanel
End Class
