<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GeoBoreImport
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
        Me.FilFrm = New System.Windows.Forms.GroupBox()
        Me.FilLst = New System.Windows.Forms.ListBox()
        Me.FilTbr = New System.Windows.Forms.ToolStrip()
        Me.FilAdd = New System.Windows.Forms.ToolStripButton()
        Me.FilDel = New System.Windows.Forms.ToolStripButton()
        Me.FilClr = New System.Windows.Forms.ToolStripButton()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ImpLay = New System.Windows.Forms.ComboBox()
        Me.ImpUpd = New System.Windows.Forms.CheckBox()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        '
        'FilFrm
        '
        Me.FilFrm.Name = "FilFrm"
        Me.FilFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilFrm.Text = "Core Log Files"
        '
        'FilLst
        '
        Me.FilLst.Name = "FilLst"
        Me.FilLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilLst.IntegralHeight = False
        Me.FilLst.HorizontalScrollbar = True
        Me.FilLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'FilTbr
        '
        Me.FilTbr.Name = "FilTbr"
        Me.FilTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        '
        'FilAdd
        '
        Me.FilAdd.Name = "FilAdd"
        Me.FilAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.FilAdd.Text = "Add"
        Me.FilAdd.ToolTipText = "Add Core Log Files"
        '
        'FilDel
        '
        Me.FilDel.Name = "FilDel"
        Me.FilDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.FilDel.Text = "Remove"
        Me.FilDel.ToolTipText = "Remove Selected Files"
        '
        'FilClr
        '
        Me.FilClr.Name = "FilClr"
        Me.FilClr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.FilClr.Text = "Clear"
        Me.FilClr.ToolTipText = "Clear The List"
        '
        'PrmFrm
        '
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Text = "Boreholes"
        '
        'PrmLyo
        '
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.ColumnCount = 2
        Me.PrmLyo.RowCount = 2
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label1.AutoSize = True
        Me.Label1.Text = "Layer:"
        '
        'ImpLay
        '
        Me.ImpLay.Name = "ImpLay"
        Me.ImpLay.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'ImpUpd
        '
        Me.ImpUpd.Name = "ImpUpd"
        Me.ImpUpd.AutoSize = True
        Me.ImpUpd.Text = "Update Existing Boreholes"
        '
        'BtnLyo
        '
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.3!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.3!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.3!))
        '
        'Accept
        '
        Me.Accept.Name = "Accept"
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Text = "Cancel"
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'ShoHlp
        '
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.Text = "Help"
        Me.Controls.Add(Me.FrmLyo)
        Me.FrmLyo.Controls.Add(Me.FilFrm, 0, 0)
        Me.FilFrm.Controls.Add(Me.FilLst)
        Me.FilFrm.Controls.Add(Me.FilTbr)
        Me.FilTbr.Items.Add(Me.FilAdd)
        Me.FilTbr.Items.Add(Me.FilDel)
        Me.FilTbr.Items.Add(Me.FilClr)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 1)
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmLyo.Controls.Add(Me.Label1, 0, 0)
        Me.PrmLyo.Controls.Add(Me.ImpLay, 1, 0)
        Me.PrmLyo.Controls.Add(Me.ImpUpd, 1, 1)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        '
        'GeoBoreImport
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(360, 380)
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Borehole Import"
        Me.Name = "GeoBoreImport"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FilFrm As System.Windows.Forms.GroupBox
    Friend WithEvents FilLst As System.Windows.Forms.ListBox
    Friend WithEvents FilTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents FilAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents FilDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents FilClr As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ImpLay As System.Windows.Forms.ComboBox
    Friend WithEvents ImpUpd As System.Windows.Forms.CheckBox
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
End Class
