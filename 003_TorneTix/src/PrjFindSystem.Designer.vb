<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrjFindSystem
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
        Me.CrdX = New System.Windows.Forms.TextBox()
        Me.CrdXLbl = New System.Windows.Forms.Label()
        Me.CrdY = New System.Windows.Forms.TextBox()
        Me.CrdYLbl = New System.Windows.Forms.Label()
        Me.PntSel = New System.Windows.Forms.Button()
        Me.FndSys = New System.Windows.Forms.Button()
        Me.SysLst = New System.Windows.Forms.ListBox()
        Me.SysLstLbl = New System.Windows.Forms.Label()
        Me.SysDes = New System.Windows.Forms.Label()
        Me.SysDesLbl = New System.Windows.Forms.Label()
        Me.BtnLyo = New System.Windows.Forms.FlowLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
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
        Me.FrmLyo.RowCount = 7
        '
        'CrdX
        '
        Me.CrdX.Name = "CrdX"
        Me.CrdX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CrdXLbl.Name = "CrdXLbl"
        Me.CrdXLbl.Text = "X (Easting)"
        Me.CrdXLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.CrdXLbl, 0, 0)
        Me.FrmLyo.Controls.Add(Me.CrdX, 1, 0)
        '
        'CrdY
        '
        Me.CrdY.Name = "CrdY"
        Me.CrdY.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CrdYLbl.Name = "CrdYLbl"
        Me.CrdYLbl.Text = "Y (Northing)"
        Me.CrdYLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.CrdYLbl, 0, 1)
        Me.FrmLyo.Controls.Add(Me.CrdY, 1, 1)
        '
        'PntSel
        '
        Me.PntSel.Name = "PntSel"
        Me.PntSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PntSel.Text = "Pick Point"
        Me.PntSel.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.PntSel, 1, 2)
        '
        'FndSys
        '
        Me.FndSys.Name = "FndSys"
        Me.FndSys.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FndSys.Text = "Find"
        Me.FndSys.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.FndSys, 1, 3)
        '
        'SysLst
        '
        Me.SysLst.Name = "SysLst"
        Me.SysLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SysLst.Height = 120
        Me.SysLstLbl.Name = "SysLstLbl"
        Me.SysLstLbl.Text = "Systems"
        Me.SysLstLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.SysLstLbl, 0, 4)
        Me.FrmLyo.Controls.Add(Me.SysLst, 1, 4)
        '
        'SysDes
        '
        Me.SysDes.Name = "SysDes"
        Me.SysDes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SysDes.Text = ""
        Me.SysDesLbl.Name = "SysDesLbl"
        Me.SysDesLbl.Text = "Description"
        Me.SysDesLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.SysDesLbl, 0, 5)
        Me.FrmLyo.Controls.Add(Me.SysDes, 1, 5)
        '
        'BtnLyo
        '
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnLyo.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.BtnLyo.AutoSize = True
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Text = "Close"
        Me.Cancel.UseVisualStyleBackColor = True
        Me.Accept.Name = "Accept"
        Me.Accept.Text = "Assign"
        Me.Accept.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.Cancel)
        Me.BtnLyo.Controls.Add(Me.Accept)
        Me.BtnLyo.Controls.Add(Me.ShoHlp)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 6)
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        '
        'PrjFindSystem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 420)
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "PrjFindSystem"
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Find Coordinate System"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CrdX As System.Windows.Forms.TextBox
    Friend WithEvents CrdXLbl As System.Windows.Forms.Label
    Friend WithEvents CrdY As System.Windows.Forms.TextBox
    Friend WithEvents CrdYLbl As System.Windows.Forms.Label
    Friend WithEvents PntSel As System.Windows.Forms.Button
    Friend WithEvents FndSys As System.Windows.Forms.Button
    Friend WithEvents SysLst As System.Windows.Forms.ListBox
    Friend WithEvents SysLstLbl As System.Windows.Forms.Label
    Friend WithEvents SysDes As System.Windows.Forms.Label
    Friend WithEvents SysDesLbl As System.Windows.Forms.Label
    Friend WithEvents BtnLyo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
End Class
