<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrjBlkPlace
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.BlkFrm = New System.Windows.Forms.GroupBox()
        Me.BlkLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LblFil = New System.Windows.Forms.Label()
        Me.FilSel = New System.Windows.Forms.Button()
        Me.FilNam = New System.Windows.Forms.TextBox()
        Me.BlkLay = New System.Windows.Forms.ComboBox()
        Me.BlkRot = New System.Windows.Forms.ComboBox()
        Me.BlkScl = New System.Windows.Forms.ComboBox()
        Me.BlkElv = New System.Windows.Forms.ComboBox()
        Me.BlkVer = New System.Windows.Forms.ComboBox()
        Me.BlkHor = New System.Windows.Forms.ComboBox()
        Me.BlkNam = New System.Windows.Forms.ComboBox()
        Me.LblNam = New System.Windows.Forms.Label()
        Me.LblHor = New System.Windows.Forms.Label()
        Me.LblVer = New System.Windows.Forms.Label()
        Me.LblElv = New System.Windows.Forms.Label()
        Me.LblScl = New System.Windows.Forms.Label()
        Me.LblRot = New System.Windows.Forms.Label()
        Me.LblLay = New System.Windows.Forms.Label()
        Me.BlkBld = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TooTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.BlkFrm.SuspendLayout()
        Me.BlkLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(62, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(53, 26)
        Me.Cancel.Text = "Cancel"
        '
        'Accept
        '
        Me.Accept.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.Accept.BackColor = System.Drawing.SystemColors.Control
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(53, 26)
        Me.Accept.Text = "OK"
        '
        'BlkFrm
        '
        Me.BlkFrm.AutoSize = True
        Me.BlkFrm.BackColor = System.Drawing.SystemColors.Control
        Me.BlkFrm.Controls.Add(Me.BlkLyo)
        Me.BlkFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkFrm.Location = New System.Drawing.Point(3, 3)
        Me.BlkFrm.Name = "BlkFrm"
        Me.BlkFrm.Size = New System.Drawing.Size(248, 247)
        Me.BlkFrm.Text = "Parameters"
        '
        'BlkLyo
        '
        Me.BlkLyo.AutoSize = True
        Me.BlkLyo.ColumnCount = 3
        Me.BlkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BlkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BlkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BlkLyo.Controls.Add(Me.LblFil, 0, 0)
        Me.BlkLyo.Controls.Add(Me.FilSel, 2, 0)
        Me.BlkLyo.Controls.Add(Me.FilNam, 1, 0)
        Me.BlkLyo.Controls.Add(Me.BlkLay, 1, 7)
        Me.BlkLyo.Controls.Add(Me.BlkRot, 1, 6)
        Me.BlkLyo.Controls.Add(Me.BlkScl, 1, 5)
        Me.BlkLyo.Controls.Add(Me.BlkElv, 1, 4)
        Me.BlkLyo.Controls.Add(Me.BlkVer, 1, 3)
        Me.BlkLyo.Controls.Add(Me.BlkHor, 1, 2)
        Me.BlkLyo.Controls.Add(Me.BlkNam, 1, 1)
        Me.BlkLyo.Controls.Add(Me.LblNam, 0, 1)
        Me.BlkLyo.Controls.Add(Me.LblHor, 0, 2)
        Me.BlkLyo.Controls.Add(Me.LblVer, 0, 3)
        Me.BlkLyo.Controls.Add(Me.LblElv, 0, 4)
        Me.BlkLyo.Controls.Add(Me.LblScl, 0, 5)
        Me.BlkLyo.Controls.Add(Me.LblRot, 0, 6)
        Me.BlkLyo.Controls.Add(Me.LblLay, 0, 7)
        Me.BlkLyo.Controls.Add(Me.BlkBld, 2, 1)
        Me.BlkLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlkLyo.Location = New System.Drawing.Point(3, 16)
        Me.BlkLyo.Name = "BlkLyo"
        Me.BlkLyo.RowCount = 9
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BlkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.BlkLyo.Size = New System.Drawing.Size(242, 228)
        '
        'LblFil
        '
        Me.LblFil.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblFil.AutoSize = True
        Me.LblFil.BackColor = System.Drawing.SystemColors.Control
        Me.LblFil.Location = New System.Drawing.Point(3, 6)
        Me.LblFil.Name = "LblFil"
        Me.LblFil.Size = New System.Drawing.Size(57, 13)
        Me.LblFil.Text = "File Name:"
        Me.LblFil.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FilSel
        '
        Me.FilSel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.FilSel.BackColor = System.Drawing.SystemColors.Control
        Me.FilSel.Location = New System.Drawing.Point(218, 2)
        Me.FilSel.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.FilSel.Name = "FilSel"
        Me.FilSel.Size = New System.Drawing.Size(21, 21)
        Me.FilSel.Text = "..."
        Me.TooTip.SetToolTip(Me.FilSel, "Select Source File")
        '
        'FilNam
        '
        Me.FilNam.AcceptsReturn = True
        Me.FilNam.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilNam.BackColor = System.Drawing.SystemColors.Control
        Me.FilNam.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FilNam.Location = New System.Drawing.Point(66, 3)
        Me.FilNam.MaxLength = 0
        Me.FilNam.Name = "FilNam"
        Me.FilNam.ReadOnly = True
        Me.FilNam.Size = New System.Drawing.Size(146, 20)
        '
        'BlkLay
        '
        Me.BlkLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BlkLay.BackColor = System.Drawing.SystemColors.Window
        Me.BlkLay.Location = New System.Drawing.Point(66, 191)
        Me.BlkLay.Name = "BlkLay"
        Me.BlkLay.Size = New System.Drawing.Size(146, 21)
        Me.BlkLay.Sorted = True
        '
        'BlkRot
        '
        Me.BlkRot.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BlkRot.BackColor = System.Drawing.SystemColors.Window
        Me.BlkRot.Location = New System.Drawing.Point(66, 164)
        Me.BlkRot.Name = "BlkRot"
        Me.BlkRot.Size = New System.Drawing.Size(146, 21)
        Me.BlkRot.Sorted = True
        Me.BlkRot.Text = "0.0"
        '
        'BlkScl
        '
        Me.BlkScl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BlkScl.BackColor = System.Drawing.SystemColors.Window
        Me.BlkScl.Location = New System.Drawing.Point(66, 137)
        Me.BlkScl.Name = "BlkScl"
        Me.BlkScl.Size = New System.Drawing.Size(146, 21)
        Me.BlkScl.Sorted = True
        Me.BlkScl.Text = "1.0"
        '
        'BlkElv
        '
        Me.BlkElv.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BlkElv.BackColor = System.Drawing.SystemColors.Window
        Me.BlkElv.Location = New System.Drawing.Point(66, 110)
        Me.BlkElv.Name = "BlkElv"
        Me.BlkElv.Size = New System.Drawing.Size(146, 21)
        Me.BlkElv.Sorted = True
        Me.BlkElv.Text = "0.0"
        '
        'BlkVer
        '
        Me.BlkVer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BlkVer.BackColor = System.Drawing.SystemColors.Window
        Me.BlkVer.Location = New System.Drawing.Point(66, 83)
        Me.BlkVer.Name = "BlkVer"
        Me.BlkVer.Size = New System.Drawing.Size(146, 21)
        Me.BlkVer.Sorted = True
        '
        'BlkHor
        '
        Me.BlkHor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BlkHor.BackColor = System.Drawing.SystemColors.Window
        Me.BlkHor.Location = New System.Drawing.Point(66, 56)
        Me.BlkHor.Name = "BlkHor"
        Me.BlkHor.Size = New System.Drawing.Size(146, 21)
        Me.BlkHor.Sorted = True
        '
        'BlkNam
        '
        Me.BlkNam.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BlkNam.BackColor = System.Drawing.SystemColors.Window
        Me.BlkNam.Location = New System.Drawing.Point(66, 29)
        Me.BlkNam.Name = "BlkNam"
        Me.BlkNam.Size = New System.Drawing.Size(146, 21)
        Me.BlkNam.Sorted = True
        '
        'LblNam
        '
        Me.LblNam.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblNam.AutoSize = True
        Me.LblNam.BackColor = System.Drawing.SystemColors.Control
        Me.LblNam.Location = New System.Drawing.Point(23, 33)
        Me.LblNam.Name = "LblNam"
        Me.LblNam.Size = New System.Drawing.Size(37, 13)
        Me.LblNam.Text = "Block:"
        Me.LblNam.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblHor
        '
        Me.LblHor.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblHor.AutoSize = True
        Me.LblHor.BackColor = System.Drawing.SystemColors.Control
        Me.LblHor.Location = New System.Drawing.Point(12, 60)
        Me.LblHor.Name = "LblHor"
        Me.LblHor.Size = New System.Drawing.Size(48, 13)
        Me.LblHor.Text = "X Coord:"
        Me.LblHor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblVer
        '
        Me.LblVer.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblVer.AutoSize = True
        Me.LblVer.BackColor = System.Drawing.SystemColors.Control
        Me.LblVer.Location = New System.Drawing.Point(12, 87)
        Me.LblVer.Name = "LblVer"
        Me.LblVer.Size = New System.Drawing.Size(48, 13)
        Me.LblVer.Text = "Y Coord:"
        Me.LblVer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblElv
        '
        Me.LblElv.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblElv.AutoSize = True
        Me.LblElv.BackColor = System.Drawing.SystemColors.Control
        Me.LblElv.Location = New System.Drawing.Point(12, 114)
        Me.LblElv.Name = "LblElv"
        Me.LblElv.Size = New System.Drawing.Size(48, 13)
        Me.LblElv.Text = "Z Coord:"
        Me.LblElv.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblScl
        '
        Me.LblScl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblScl.AutoSize = True
        Me.LblScl.BackColor = System.Drawing.SystemColors.Control
        Me.LblScl.Location = New System.Drawing.Point(23, 141)
        Me.LblScl.Name = "LblScl"
        Me.LblScl.Size = New System.Drawing.Size(37, 13)
        Me.LblScl.Text = "Scale:"
        Me.LblScl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblRot
        '
        Me.LblRot.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblRot.AutoSize = True
        Me.LblRot.BackColor = System.Drawing.SystemColors.Control
        Me.LblRot.Location = New System.Drawing.Point(10, 168)
        Me.LblRot.Name = "LblRot"
        Me.LblRot.Size = New System.Drawing.Size(50, 13)
        Me.LblRot.Text = "Rotation:"
        Me.LblRot.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblLay
        '
        Me.LblLay.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LblLay.AutoSize = True
        Me.LblLay.BackColor = System.Drawing.SystemColors.Control
        Me.LblLay.Location = New System.Drawing.Point(24, 195)
        Me.LblLay.Name = "LblLay"
        Me.LblLay.Size = New System.Drawing.Size(36, 13)
        Me.LblLay.Text = "Layer:"
        Me.LblLay.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BlkBld
        '
        Me.BlkBld.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BlkBld.BackColor = System.Drawing.SystemColors.Control
        Me.BlkBld.Enabled = False
        Me.BlkBld.Location = New System.Drawing.Point(218, 29)
        Me.BlkBld.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.BlkBld.Name = "BlkBld"
        Me.BlkBld.Size = New System.Drawing.Size(21, 21)
        Me.BlkBld.Text = "B"
        Me.TooTip.SetToolTip(Me.BlkBld, "Build Block with Fields")
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
        Me.ShoHlp.Location = New System.Drawing.Point(121, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(53, 26)
        Me.ShoHlp.Text = "Help"
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BlkFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(254, 288)
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(38, 256)
        Me.BtnLyo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(177, 32)
        '
        'PrjBlkPlace
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(260, 294)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrjBlkPlace"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Projections Block Place"
        Me.BlkFrm.ResumeLayout(False)
        Me.BlkFrm.PerformLayout()
        Me.BlkLyo.ResumeLayout(False)
        Me.BlkLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents BlkFrm As System.Windows.Forms.GroupBox
    Public WithEvents BlkNam As System.Windows.Forms.ComboBox
    Public WithEvents BlkHor As System.Windows.Forms.ComboBox
    Public WithEvents BlkVer As System.Windows.Forms.ComboBox
    Public WithEvents BlkElv As System.Windows.Forms.ComboBox
    Public WithEvents BlkScl As System.Windows.Forms.ComboBox
    Public WithEvents BlkRot As System.Windows.Forms.ComboBox
    Public WithEvents BlkLay As System.Windows.Forms.ComboBox
    Public WithEvents LblNam As System.Windows.Forms.Label
    Public WithEvents LblHor As System.Windows.Forms.Label
    Public WithEvents LblVer As System.Windows.Forms.Label
    Public WithEvents LblElv As System.Windows.Forms.Label
    Public WithEvents LblScl As System.Windows.Forms.Label
    Public WithEvents LblRot As System.Windows.Forms.Label
    Public WithEvents LblLay As System.Windows.Forms.Label
    Public WithEvents LblFil As System.Windows.Forms.Label
    Public WithEvents FilNam As System.Windows.Forms.TextBox
    Public WithEvents FilSel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents BlkLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents BlkBld As System.Windows.Forms.Button
    Friend WithEvents TooTip As System.Windows.Forms.ToolTip
End Class
