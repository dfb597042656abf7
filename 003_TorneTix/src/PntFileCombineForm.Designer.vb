<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PntFileCombine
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.PrcAdd = New System.Windows.Forms.Button()
        Me.PrcClr = New System.Windows.Forms.Button()
        Me.ExpFmt = New System.Windows.Forms.ComboBox()
        Me.OutFrm = New System.Windows.Forms.GroupBox()
        Me.OutLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.OutSel = New System.Windows.Forms.Button()
        Me.OutFil = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.OrdTop = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.OrdMup = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.StaFrm = New System.Windows.Forms.GroupBox()
        Me.StaLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.OvrPro = New System.Windows.Forms.ProgressBar()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.OrdRev = New System.Windows.Forms.Button()
        Me.PrcFrm = New System.Windows.Forms.GroupBox()
        Me.PrcLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.FilNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FilPth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OrdMdn = New System.Windows.Forms.Button()
        Me.OrdBot = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.OutFrm.SuspendLayout()
        Me.OutLyo.SuspendLayout()
        Me.StaFrm.SuspendLayout()
        Me.StaLyo.SuspendLayout()
        Me.PrcFrm.SuspendLayout()
        Me.PrcLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'PrcAdd
        '
        Me.PrcAdd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PrcAdd.Location = New System.Drawing.Point(3, 149)
        Me.PrcAdd.Name = "PrcAdd"
        Me.PrcAdd.Size = New System.Drawing.Size(178, 25)
        Me.PrcAdd.Text = "Add Files ..."
        '
        'PrcClr
        '
        Me.PrcClr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PrcClr.Location = New System.Drawing.Point(187, 149)
        Me.PrcClr.Name = "PrcClr"
        Me.PrcClr.Size = New System.Drawing.Size(178, 25)
        Me.PrcClr.Text = "Clear List"
        '
        'ExpFmt
        '
        Me.ExpFmt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExpFmt.BackColor = System.Drawing.SystemColors.Window
        Me.ExpFmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ExpFmt.Location = New System.Drawing.Point(67, 30)
        Me.ExpFmt.Name = "ExpFmt"
        Me.ExpFmt.Size = New System.Drawing.Size(330, 21)
        '
        'OutFrm
        '
        Me.OutFrm.AutoSize = True
        Me.OutFrm.Controls.Add(Me.OutLyo)
        Me.OutFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OutFrm.Location = New System.Drawing.Point(3, 205)
        Me.OutFrm.Name = "OutFrm"
        Me.OutFrm.Size = New System.Drawing.Size(476, 73)
        Me.OutFrm.Text = "Combined File Information"
        '
        'OutLyo
        '
        Me.OutLyo.AutoSize = True
        Me.OutLyo.ColumnCount = 3
        Me.OutLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.OutLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OutLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.OutLyo.Controls.Add(Me.OutSel, 2, 0)
        Me.OutLyo.Controls.Add(Me.OutFil, 1, 0)
        Me.OutLyo.Controls.Add(Me.ExpFmt, 1, 1)
        Me.OutLyo.Controls.Add(Me.Label1, 0, 0)
        Me.OutLyo.Controls.Add(Me.Label6, 0, 1)
        Me.OutLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OutLyo.Location = New System.Drawing.Point(3, 16)
        Me.OutLyo.Name = "OutLyo"
        Me.OutLyo.RowCount = 2
        Me.OutLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.OutLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.OutLyo.Size = New System.Drawing.Size(470, 54)
        '
        'OutSel
        '
        Me.OutSel.Location = New System.Drawing.Point(403, 3)
        Me.OutSel.Name = "OutSel"
        Me.OutSel.Size = New System.Drawing.Size(64, 21)
        Me.OutSel.Text = "Select ..."
        '
        'OutFil
        '
        Me.OutFil.AcceptsReturn = True
        Me.OutFil.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OutFil.BackColor = System.Drawing.SystemColors.Window
        Me.OutFil.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OutFil.Location = New System.Drawing.Point(67, 3)
        Me.OutFil.MaxLength = 0
        Me.OutFil.Name = "OutFil"
        Me.OutFil.Size = New System.Drawing.Size(330, 20)
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 7)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 13)
        Me.Label1.Text = "Output File:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 34)
        Me.Label6.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 13)
        Me.Label6.Text = "File Format:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'OrdTop
        '
        Me.OrdTop.Location = New System.Drawing.Point(371, 2)
        Me.OrdTop.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.OrdTop.Name = "OrdTop"
        Me.OrdTop.Size = New System.Drawing.Size(96, 24)
        Me.OrdTop.Text = "Move To Top"
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(75, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(65, 24)
        Me.Cancel.Text = "Cancel"
        '
        'OrdMup
        '
        Me.OrdMup.Location = New System.Drawing.Point(371, 30)
        Me.OrdMup.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.OrdMup.Name = "OrdMup"
        Me.OrdMup.Size = New System.Drawing.Size(96, 24)
        Me.OrdMup.Text = "Move Up"
        '
        'Accept
        '
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(65, 24)
        Me.Accept.Text = "OK"
        '
        'StaFrm
        '
        Me.StaFrm.AutoSize = True
        Me.StaFrm.Controls.Add(Me.StaLyo)
        Me.StaFrm.Location = New System.Drawing.Point(3, 284)
        Me.StaFrm.Name = "StaFrm"
        Me.StaFrm.Size = New System.Drawing.Size(476, 40)
        Me.StaFrm.Text = "Status Display"
        '
        'StaLyo
        '
        Me.StaLyo.AutoSize = True
        Me.StaLyo.ColumnCount = 2
        Me.StaLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.StaLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.StaLyo.Controls.Add(Me.OvrPro, 1, 0)
        Me.StaLyo.Controls.Add(Me.Label5, 0, 0)
        Me.StaLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StaLyo.Location = New System.Drawing.Point(3, 16)
        Me.StaLyo.Name = "StaLyo"
        Me.StaLyo.RowCount = 1
        Me.StaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.StaLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21.0!))
        Me.StaLyo.Size = New System.Drawing.Size(470, 21)
        '
        'OvrPro
        '
        Me.OvrPro.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OvrPro.Location = New System.Drawing.Point(53, 4)
        Me.OvrPro.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.OvrPro.Name = "OvrPro"
        Me.OvrPro.Size = New System.Drawing.Size(414, 13)
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 4)
        Me.Label5.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(43, 13)
        Me.Label5.Text = "Overall:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OrdRev
        '
        Me.OrdRev.Location = New System.Drawing.Point(371, 114)
        Me.OrdRev.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.OrdRev.Name = "OrdRev"
        Me.OrdRev.Size = New System.Drawing.Size(96, 24)
        Me.OrdRev.Text = "Reverse"
        '
        'PrcFrm
        '
        Me.PrcFrm.Controls.Add(Me.PrcLyo)
        Me.PrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrcFrm.Name = "PrcFrm"
        Me.PrcFrm.Size = New System.Drawing.Size(476, 196)
        Me.PrcFrm.Text = "Process Files"
        '
        'PrcLyo
        '
        Me.PrcLyo.ColumnCount = 3
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrcLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.PrcLyo.Controls.Add(Me.PrcGrd, 0, 0)
        Me.PrcLyo.Controls.Add(Me.OrdTop, 2, 0)
        Me.PrcLyo.Controls.Add(Me.PrcAdd, 0, 6)
        Me.PrcLyo.Controls.Add(Me.OrdMup, 2, 1)
        Me.PrcLyo.Controls.Add(Me.PrcClr, 1, 6)
        Me.PrcLyo.Controls.Add(Me.OrdMdn, 2, 2)
        Me.PrcLyo.Controls.Add(Me.OrdBot, 2, 3)
        Me.PrcLyo.Controls.Add(Me.OrdRev, 2, 4)
        Me.PrcLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrcLyo.Name = "PrcLyo"
        Me.PrcLyo.RowCount = 7
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrcLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrcLyo.Size = New System.Drawing.Size(470, 177)
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.AllowUserToResizeRows = False
        Me.PrcGrd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FilNam, Me.FilPth})
        Me.PrcLyo.SetColumnSpan(Me.PrcGrd, 2)
        Me.PrcGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.PrcGrd.Location = New System.Drawing.Point(3, 3)
        Me.PrcGrd.MultiSelect = False
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersVisible = False
        Me.PrcLyo.SetRowSpan(Me.PrcGrd, 6)
        Me.PrcGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrcGrd.Size = New System.Drawing.Size(362, 140)
        '
        'FilNam
        '
        Me.FilNam.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.FilNam.HeaderText = "Name"
        Me.FilNam.Name = "FilNam"
        Me.FilNam.ReadOnly = True
        Me.FilNam.Width = 60
        '
        'FilPth
        '
        Me.FilPth.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.FilPth.HeaderText = "Path"
        Me.FilPth.Name = "FilPth"
        Me.FilPth.ReadOnly = True
        '
        'OrdMdn
        '
        Me.OrdMdn.Location = New System.Drawing.Point(371, 58)
        Me.OrdMdn.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.OrdMdn.Name = "OrdMdn"
        Me.OrdMdn.Size = New System.Drawing.Size(96, 24)
        Me.OrdMdn.Text = "Move Down"
        '
        'OrdBot
        '
        Me.OrdBot.Location = New System.Drawing.Point(371, 86)
        Me.OrdBot.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.OrdBot.Name = "OrdBot"
        Me.OrdBot.Size = New System.Drawing.Size(96, 24)
        Me.OrdBot.Text = "Move To Bottom"
        '
        'ShoHlp
        '
        Me.ShoHlp.Location = New System.Drawing.Point(147, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(66, 24)
        Me.ShoHlp.Text = "Help ..."
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.StaFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.PrcFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 3)
        Me.FrmLyo.Controls.Add(Me.OutFrm, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.Size = New System.Drawing.Size(482, 363)
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLyo.AutoSize = True
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(133, 330)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(216, 30)
        '
        'PntFileCombine
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(488, 366)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 400)
        Me.Name = "PntFileCombine"
        Me.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Point File Combine"
        Me.OutFrm.ResumeLayout(False)
        Me.OutFrm.PerformLayout()
        Me.OutLyo.ResumeLayout(False)
        Me.OutLyo.PerformLayout()
        Me.StaFrm.ResumeLayout(False)
        Me.StaFrm.PerformLayout()
        Me.StaLyo.ResumeLayout(False)
        Me.StaLyo.PerformLayout()
        Me.PrcFrm.ResumeLayout(False)
        Me.PrcLyo.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents PrcAdd As System.Windows.Forms.Button
    Public WithEvents PrcClr As System.Windows.Forms.Button
    Public WithEvents ExpFmt As System.Windows.Forms.ComboBox
    Public WithEvents OutFrm As System.Windows.Forms.GroupBox
    Public WithEvents OutSel As System.Windows.Forms.Button
    Public WithEvents OutFil As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents OrdTop As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents OrdMup As System.Windows.Forms.Button
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents StaFrm As System.Windows.Forms.GroupBox
    Public WithEvents OrdRev As System.Windows.Forms.Button
    Public WithEvents PrcFrm As System.Windows.Forms.GroupBox
    Public WithEvents OrdMdn As System.Windows.Forms.Button
    Public WithEvents OrdBot As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents StaLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OvrPro As System.Windows.Forms.ProgressBar
    Public WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents OutLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrcLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FilNam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FilPth As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
