<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GeoBoreColumns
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
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.CorFrm = New System.Windows.Forms.GroupBox()
        Me.CorLst = New System.Windows.Forms.ListBox()
        Me.CorTbr = New System.Windows.Forms.ToolStrip()
        Me.SelAll = New System.Windows.Forms.ToolStripButton()
        Me.SelNon = New System.Windows.Forms.ToolStripButton()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DrwLay = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DrwWid = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DrwGap = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.DrwScl = New System.Windows.Forms.TextBox()
        Me.DrwLab = New System.Windows.Forms.CheckBox()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FrmLyo.SuspendLayout()
        Me.CorFrm.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.CorFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 140.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        '
        'CorFrm
        '
        Me.CorFrm.Controls.Add(Me.CorLst)
        Me.CorFrm.Controls.Add(Me.CorTbr)
        Me.CorFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CorFrm.Name = "CorFrm"
        Me.CorFrm.Text = "Boreholes"
        '
        'CorLst
        '
        Me.CorLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CorLst.IntegralHeight = False
        Me.CorLst.Name = "CorLst"
        Me.CorLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'CorTbr
        '
        Me.CorTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.CorTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelAll, Me.SelNon})
        Me.CorTbr.Name = "CorTbr"
        '
        'SelAll
        '
        Me.SelAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SelAll.Name = "SelAll"
        Me.SelAll.Text = "All"
        Me.SelAll.ToolTipText = "Select All Boreholes"
        '
        'SelNon
        '
        Me.SelNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SelNon.Name = "SelNon"
        Me.SelNon.Text = "None"
        Me.SelNon.ToolTipText = "Clear Selection"
        '
        'PrmFrm
        '
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Text = "Columns"
        '
        'PrmLyo
        '
        Me.PrmLyo.ColumnCount = 2
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.Controls.Add(Me.Label1, 0, 0)
        Me.PrmLyo.Controls.Add(Me.DrwLay, 1, 0)
        Me.PrmLyo.Controls.Add(Me.Label2, 0, 1)
        Me.PrmLyo.Controls.Add(Me.DrwWid, 1, 1)
        Me.PrmLyo.Controls.Add(Me.Label3, 0, 2)
        Me.PrmLyo.Controls.Add(Me.DrwGap, 1, 2)
        Me.PrmLyo.Controls.Add(Me.Label4, 0, 3)
        Me.PrmLyo.Controls.Add(Me.DrwScl, 1, 3)
        Me.PrmLyo.Controls.Add(Me.DrwLab, 1, 4)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 5
        '
        'Labels and values
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label1.AutoSize = True
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Layer:"
        Me.DrwLay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DrwLay.Name = "DrwLay"
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label2.AutoSize = True
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Column Width:"
        Me.DrwWid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DrwWid.Name = "DrwWid"
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label3.AutoSize = True
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Column Gap:"
        Me.DrwGap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DrwGap.Name = "DrwGap"
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label4.AutoSize = True
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "Vertical Scale:"
        Me.DrwScl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DrwScl.Name = "DrwScl"
        Me.DrwLab.AutoSize = True
        Me.DrwLab.Name = "DrwLab"
        Me.DrwLab.Text = "Label Names and Codes"
        '
        'BtnLyo
        '
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.3!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.3!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.3!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Name = "Accept"
        Me.Accept.Text = "OK"
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Text = "Cancel"
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Text = "Help"
        '
        'GeoBoreColumns
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(300, 420)
        Me.Controls.Add(Me.FrmLyo)
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.Name = "GeoBoreColumns"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Borehole Columns"
        Me.BtnLyo.ResumeLayout(False)
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.PrmFrm.ResumeLayout(False)
        Me.CorFrm.ResumeLayout(False)
        Me.CorFrm.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CorFrm As System.Windows.Forms.GroupBox
    Friend WithEvents CorLst As System.Windows.Forms.ListBox
    Friend WithEvents CorTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents SelAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents SelNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DrwLay As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DrwWid As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DrwGap As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents DrwScl As System.Windows.Forms.TextBox
    Friend WithEvents DrwLab As System.Windows.Forms.CheckBox
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
End Class
