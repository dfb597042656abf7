<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImgSymbols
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
        Me.ImgFrm = New System.Windows.Forms.GroupBox()
        Me.ImgLst = New System.Windows.Forms.ListBox()
        Me.ImgTbr = New System.Windows.Forms.ToolStrip()
        Me.ImgAdd = New System.Windows.Forms.ToolStripButton()
        Me.ImgDel = New System.Windows.Forms.ToolStripButton()
        Me.ImgClr = New System.Windows.Forms.ToolStripButton()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SymBlk = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SymSiz = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SymLay = New System.Windows.Forms.ComboBox()
        Me.SymRot = New System.Windows.Forms.CheckBox()
        Me.SymElv = New System.Windows.Forms.CheckBox()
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
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        '
        'ImgFrm
        '
        Me.ImgFrm.Name = "ImgFrm"
        Me.ImgFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ImgFrm.Text = "Geotagged Images"
        '
        'ImgLst
        '
        Me.ImgLst.Name = "ImgLst"
        Me.ImgLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ImgLst.IntegralHeight = False
        Me.ImgLst.HorizontalScrollbar = True
        Me.ImgLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'ImgTbr
        '
        Me.ImgTbr.Name = "ImgTbr"
        Me.ImgTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        '
        'ImgAdd
        '
        Me.ImgAdd.Name = "ImgAdd"
        Me.ImgAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ImgAdd.Text = "Add"
        Me.ImgAdd.ToolTipText = "Add Images"
        '
        'ImgDel
        '
        Me.ImgDel.Name = "ImgDel"
        Me.ImgDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ImgDel.Text = "Remove"
        Me.ImgDel.ToolTipText = "Remove Selected Images"
        '
        'ImgClr
        '
        Me.ImgClr.Name = "ImgClr"
        Me.ImgClr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ImgClr.Text = "Clear"
        Me.ImgClr.ToolTipText = "Clear The List"
        '
        'PrmFrm
        '
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Text = "Symbol"
        '
        'PrmLyo
        '
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.ColumnCount = 2
        Me.PrmLyo.RowCount = 5
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label1.AutoSize = True
        Me.Label1.Text = "Block:"
        '
        'SymBlk
        '
        Me.SymBlk.Name = "SymBlk"
        Me.SymBlk.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SymBlk.Sorted = True
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label2.AutoSize = True
        Me.Label2.Text = "Scale:"
        '
        'SymSiz
        '
        Me.SymSiz.Name = "SymSiz"
        Me.SymSiz.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'Label3
        '
        Me.Label3.Name = "Label3"
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label3.AutoSize = True
        Me.Label3.Text = "Layer:"
        '
        'SymLay
        '
        Me.SymLay.Name = "SymLay"
        Me.SymLay.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'SymRot
        '
        Me.SymRot.Name = "SymRot"
        Me.SymRot.AutoSize = True
        Me.SymRot.Text = "Rotate By Image Direction"
        '
        'SymElv
        '
        Me.SymElv.Name = "SymElv"
        Me.SymElv.AutoSize = True
        Me.SymElv.Text = "Use GPS Altitude As Elevation"
        '
        'BtnLyo
        '
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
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
        Me.FrmLyo.Controls.Add(Me.ImgFrm, 0, 0)
        Me.ImgFrm.Controls.Add(Me.ImgLst)
        Me.ImgFrm.Controls.Add(Me.ImgTbr)
        Me.ImgTbr.Items.Add(Me.ImgAdd)
        Me.ImgTbr.Items.Add(Me.ImgDel)
        Me.ImgTbr.Items.Add(Me.ImgClr)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 1)
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmLyo.Controls.Add(Me.Label1, 0, 0)
        Me.PrmLyo.Controls.Add(Me.SymBlk, 1, 0)
        Me.PrmLyo.Controls.Add(Me.Label2, 0, 1)
        Me.PrmLyo.Controls.Add(Me.SymSiz, 1, 1)
        Me.PrmLyo.Controls.Add(Me.Label3, 0, 2)
        Me.PrmLyo.Controls.Add(Me.SymLay, 1, 2)
        Me.PrmLyo.Controls.Add(Me.SymRot, 1, 3)
        Me.PrmLyo.Controls.Add(Me.SymElv, 1, 4)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        '
        'ImgSymbols
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(380, 440)
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Image Symbols"
        Me.Name = "ImgSymbols"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ImgFrm As System.Windows.Forms.GroupBox
    Friend WithEvents ImgLst As System.Windows.Forms.ListBox
    Friend WithEvents ImgTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents ImgAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImgDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImgClr As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SymBlk As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SymSiz As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents SymLay As System.Windows.Forms.ComboBox
    Friend WithEvents SymRot As System.Windows.Forms.CheckBox
    Friend WithEvents SymElv As System.Windows.Forms.CheckBox
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
End Class
