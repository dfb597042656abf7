<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AliPntImport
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
        Me.FilBro = New System.Windows.Forms.Button()
        Me.AliLst = New System.Windows.Forms.ComboBox()
        Me.AliLstLbl = New System.Windows.Forms.Label()
        Me.FmtLst = New System.Windows.Forms.ComboBox()
        Me.FmtLstLbl = New System.Windows.Forms.Label()
        Me.SkpHdr = New System.Windows.Forms.CheckBox()
        Me.SkpHdrLbl = New System.Windows.Forms.Label()
        Me.PrvGrd = New System.Windows.Forms.DataGridView()
        Me.PrvGrdLbl = New System.Windows.Forms.Label()
        Me.StaLbl = New System.Windows.Forms.Label()
        Me.BtnLyo = New System.Windows.Forms.FlowLayoutPanel()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.PntImp = New System.Windows.Forms.Button()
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
        Me.FrmLyo.RowCount = 8
        '
        'FilNam
        '
        Me.FilNam.Name = "FilNam"
        Me.FilNam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilNamLbl.Name = "FilNamLbl"
        Me.FilNamLbl.Text = "Point File"
        Me.FilNamLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilNamLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.FilNamLbl, 0, 0)
        Me.FrmLyo.Controls.Add(Me.FilNam, 1, 0)
        '
        'FilBro
        '
        Me.FilBro.Name = "FilBro"
        Me.FilBro.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilBro.Text = "Browse ..."
        Me.FilBro.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.FilBro, 0, 1)
        Me.FrmLyo.SetColumnSpan(Me.FilBro, 2)
        '
        'AliLst
        '
        Me.AliLst.Name = "AliLst"
        Me.AliLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AliLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AliLstLbl.Name = "AliLstLbl"
        Me.AliLstLbl.Text = "Alignment"
        Me.AliLstLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AliLstLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.AliLstLbl, 0, 2)
        Me.FrmLyo.Controls.Add(Me.AliLst, 1, 2)
        '
        'FmtLst
        '
        Me.FmtLst.Name = "FmtLst"
        Me.FmtLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FmtLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FmtLstLbl.Name = "FmtLstLbl"
        Me.FmtLstLbl.Text = "Format"
        Me.FmtLstLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FmtLstLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.FmtLstLbl, 0, 3)
        Me.FrmLyo.Controls.Add(Me.FmtLst, 1, 3)
        '
        'SkpHdr
        '
        Me.SkpHdr.Name = "SkpHdr"
        Me.SkpHdr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SkpHdr.Text = "Skip header line"
        Me.SkpHdrLbl.Name = "SkpHdrLbl"
        Me.SkpHdrLbl.Text = "First Line"
        Me.SkpHdrLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SkpHdrLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.SkpHdrLbl, 0, 4)
        Me.FrmLyo.Controls.Add(Me.SkpHdr, 1, 4)
        '
        'PrvGrd
        '
        Me.PrvGrd.Name = "PrvGrd"
        Me.PrvGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrvGrd.AllowUserToAddRows = False
        Me.PrvGrd.ReadOnly = True
        Me.PrvGrd.Height = 180
        Me.PrvGrdLbl.Name = "PrvGrdLbl"
        Me.PrvGrdLbl.Text = "Preview"
        Me.PrvGrdLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrvGrdLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.PrvGrdLbl, 0, 5)
        Me.FrmLyo.Controls.Add(Me.PrvGrd, 1, 5)
        '
        'StaLbl
        '
        Me.StaLbl.Name = "StaLbl"
        Me.StaLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.StaLbl, 0, 6)
        Me.FrmLyo.SetColumnSpan(Me.StaLbl, 2)
        '
        'BtnLyo
        '
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnLyo.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.BtnLyo.AutoSize = True
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Text = "Close"
        Me.Cancel.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.Cancel)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.ShoHlp)
        Me.PntImp.Name = "PntImp"
        Me.PntImp.Text = "Import"
        Me.PntImp.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.PntImp)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 7)
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        '
        'AliPntImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "AliPntImport"
        Me.ClientSize = New System.Drawing.Size(460, 460)
        Me.CancelButton = Me.Cancel
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Alignment Points Import"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FilNam As System.Windows.Forms.TextBox
    Friend WithEvents FilNamLbl As System.Windows.Forms.Label
    Friend WithEvents FilBro As System.Windows.Forms.Button
    Friend WithEvents AliLst As System.Windows.Forms.ComboBox
    Friend WithEvents AliLstLbl As System.Windows.Forms.Label
    Friend WithEvents FmtLst As System.Windows.Forms.ComboBox
    Friend WithEvents FmtLstLbl As System.Windows.Forms.Label
    Friend WithEvents SkpHdr As System.Windows.Forms.CheckBox
    Friend WithEvents SkpHdrLbl As System.Windows.Forms.Label
    Friend WithEvents PrvGrd As System.Windows.Forms.DataGridView
    Friend WithEvents PrvGrdLbl As System.Windows.Forms.Label
    Friend WithEvents StaLbl As System.Windows.Forms.Label
    Friend WithEvents BtnLyo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents PntImp As System.Windows.Forms.Button
End Class
