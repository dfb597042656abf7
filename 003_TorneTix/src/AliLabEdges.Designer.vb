<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AliLabEdges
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
        Me.AliLst = New System.Windows.Forms.ComboBox()
        Me.AliLstLbl = New System.Windows.Forms.Label()
        Me.LabLin = New System.Windows.Forms.CheckBox()
        Me.LabLinLbl = New System.Windows.Forms.Label()
        Me.LabArc = New System.Windows.Forms.CheckBox()
        Me.LabArcLbl = New System.Windows.Forms.Label()
        Me.LayNam = New System.Windows.Forms.TextBox()
        Me.LayNamLbl = New System.Windows.Forms.Label()
        Me.TxtHgt = New System.Windows.Forms.TextBox()
        Me.TxtHgtLbl = New System.Windows.Forms.Label()
        Me.TxtOfs = New System.Windows.Forms.TextBox()
        Me.TxtOfsLbl = New System.Windows.Forms.Label()
        Me.StaLbl = New System.Windows.Forms.Label()
        Me.BtnLyo = New System.Windows.Forms.FlowLayoutPanel()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.LabAdd = New System.Windows.Forms.Button()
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
        'AliLst
        '
        Me.AliLst.Name = "AliLst"
        Me.AliLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AliLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AliLstLbl.Name = "AliLstLbl"
        Me.AliLstLbl.Text = "Alignment"
        Me.AliLstLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AliLstLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.AliLstLbl, 0, 0)
        Me.FrmLyo.Controls.Add(Me.AliLst, 1, 0)
        '
        'LabLin
        '
        Me.LabLin.Name = "LabLin"
        Me.LabLin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabLin.Text = "Bearing and distance"
        Me.LabLin.Checked = True
        Me.LabLinLbl.Name = "LabLinLbl"
        Me.LabLinLbl.Text = "Lines"
        Me.LabLinLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabLinLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.LabLinLbl, 0, 1)
        Me.FrmLyo.Controls.Add(Me.LabLin, 1, 1)
        '
        'LabArc
        '
        Me.LabArc.Name = "LabArc"
        Me.LabArc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabArc.Text = "Radius and length"
        Me.LabArc.Checked = True
        Me.LabArcLbl.Name = "LabArcLbl"
        Me.LabArcLbl.Text = "Curves"
        Me.LabArcLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabArcLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.LabArcLbl, 0, 2)
        Me.FrmLyo.Controls.Add(Me.LabArc, 1, 2)
        '
        'LayNam
        '
        Me.LayNam.Name = "LayNam"
        Me.LayNam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayNam.Text = "ALI-LABEL"
        Me.LayNamLbl.Name = "LayNamLbl"
        Me.LayNamLbl.Text = "Layer"
        Me.LayNamLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayNamLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.LayNamLbl, 0, 3)
        Me.FrmLyo.Controls.Add(Me.LayNam, 1, 3)
        '
        'TxtHgt
        '
        Me.TxtHgt.Name = "TxtHgt"
        Me.TxtHgt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TxtHgt.Text = "2.5"
        Me.TxtHgtLbl.Name = "TxtHgtLbl"
        Me.TxtHgtLbl.Text = "Text Height"
        Me.TxtHgtLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TxtHgtLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.TxtHgtLbl, 0, 4)
        Me.FrmLyo.Controls.Add(Me.TxtHgt, 1, 4)
        '
        'TxtOfs
        '
        Me.TxtOfs.Name = "TxtOfs"
        Me.TxtOfs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TxtOfs.Text = "1.0"
        Me.TxtOfsLbl.Name = "TxtOfsLbl"
        Me.TxtOfsLbl.Text = "Text Offset"
        Me.TxtOfsLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TxtOfsLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.TxtOfsLbl, 0, 5)
        Me.FrmLyo.Controls.Add(Me.TxtOfs, 1, 5)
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
        Me.LabAdd.Name = "LabAdd"
        Me.LabAdd.Text = "Label"
        Me.LabAdd.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.LabAdd)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 7)
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        '
        'AliLabEdges
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "AliLabEdges"
        Me.ClientSize = New System.Drawing.Size(400, 330)
        Me.CancelButton = Me.Cancel
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Alignment Edge Labels"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents AliLst As System.Windows.Forms.ComboBox
    Friend WithEvents AliLstLbl As System.Windows.Forms.Label
    Friend WithEvents LabLin As System.Windows.Forms.CheckBox
    Friend WithEvents LabLinLbl As System.Windows.Forms.Label
    Friend WithEvents LabArc As System.Windows.Forms.CheckBox
    Friend WithEvents LabArcLbl As System.Windows.Forms.Label
    Friend WithEvents LayNam As System.Windows.Forms.TextBox
    Friend WithEvents LayNamLbl As System.Windows.Forms.Label
    Friend WithEvents TxtHgt As System.Windows.Forms.TextBox
    Friend WithEvents TxtHgtLbl As System.Windows.Forms.Label
    Friend WithEvents TxtOfs As System.Windows.Forms.TextBox
    Friend WithEvents TxtOfsLbl As System.Windows.Forms.Label
    Friend WithEvents StaLbl As System.Windows.Forms.Label
    Friend WithEvents BtnLyo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents LabAdd As System.Windows.Forms.Button
End Class
