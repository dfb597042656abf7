<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EntDataProp
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EntDataProp))
        Me.WrkGrd = New System.Windows.Forms.DataGridView()
        Me.DatFld = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ObjPrp = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.DatFrm = New System.Windows.Forms.GroupBox()
        Me.TooStr = New System.Windows.Forms.ToolStrip()
        Me.SelObj = New System.Windows.Forms.ToolStripButton()
        Me.TblNam = New System.Windows.Forms.ToolStripComboBox()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.RowAdd = New System.Windows.Forms.ToolStripButton()
        Me.RowDel = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.FilLod = New System.Windows.Forms.ToolStripButton()
        Me.FilSav = New System.Windows.Forms.ToolStripButton()
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
        Me.TrnFrm = New System.Windows.Forms.GroupBox()
        Me.TrnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrpDat = New System.Windows.Forms.RadioButton()
        Me.DatPrp = New System.Windows.Forms.RadioButton()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.DatFrm.SuspendLayout()
        Me.TooStr.SuspendLayout()
        Me.TrnFrm.SuspendLayout()
        Me.TrnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'WrkGrd
        '
        Me.WrkGrd.AllowUserToAddRows = False
        Me.WrkGrd.AllowUserToDeleteRows = False
        Me.WrkGrd.AllowUserToResizeColumns = False
        Me.WrkGrd.AllowUserToResizeRows = False
        Me.WrkGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.WrkGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.WrkGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.WrkGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DatFld, Me.ObjPrp})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.WrkGrd.DefaultCellStyle = DataGridViewCellStyle2
        Me.WrkGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WrkGrd.Location = New System.Drawing.Point(6, 45)
        Me.WrkGrd.Name = "WrkGrd"
        Me.WrkGrd.RowHeadersVisible = False
        Me.WrkGrd.RowTemplate.Height = 21
        Me.WrkGrd.Size = New System.Drawing.Size(355, 371)
        '
        'DatFld
        '
        Me.DatFld.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DatFld.HeaderText = "Data Field"
        Me.DatFld.Name = "DatFld"
        Me.DatFld.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DatFld.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'ObjPrp
        '
        Me.ObjPrp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ObjPrp.HeaderText = "Object Property"
        Me.ObjPrp.Name = "ObjPrp"
        Me.ObjPrp.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ObjPrp.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.DatFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.TrnFrm, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 49.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(373, 510)
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(29, 480)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(314, 27)
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.Location = New System.Drawing.Point(211, 0)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(100, 27)
        Me.ShoHlp.Text = "Help ..."
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Location = New System.Drawing.Point(107, 0)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(98, 27)
        Me.Cancel.Text = "Cancel"
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Location = New System.Drawing.Point(3, 0)
        Me.Accept.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(98, 27)
        Me.Accept.Text = "OK"
        '
        'DatFrm
        '
        Me.DatFrm.Controls.Add(Me.WrkGrd)
        Me.DatFrm.Controls.Add(Me.TooStr)
        Me.DatFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DatFrm.Location = New System.Drawing.Point(3, 3)
        Me.DatFrm.Name = "DatFrm"
        Me.DatFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.DatFrm.Size = New System.Drawing.Size(367, 422)
        Me.DatFrm.Text = "Data"
        '
        'TooStr
        '
        Me.TooStr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelObj, Me.TblNam, Me.SepOne, Me.RowAdd, Me.RowDel, Me.SepTwo, Me.FilLod, Me.FilSav, Me.TbrPrt})
        Me.TooStr.Location = New System.Drawing.Point(6, 19)
        Me.TooStr.Name = "TooStr"
        Me.TooStr.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.TooStr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TooStr.Size = New System.Drawing.Size(355, 26)
        '
        'SelObj
        '
        Me.SelObj.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelObj.Image = Global.TorneTix.My.Resources.Resources.PICKOBJ_DK
        Me.SelObj.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SelObj.Name = "SelObj"
        Me.SelObj.Size = New System.Drawing.Size(23, 20)
        Me.SelObj.Tag = "PICKOBJ"
        Me.SelObj.Text = "Select Objects"
        '
        'TblNam
        '
        Me.TblNam.AutoSize = False
        Me.TblNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TblNam.Name = "TblNam"
        Me.TblNam.Size = New System.Drawing.Size(198, 23)
        Me.TblNam.Sorted = True
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 23)
        '
        'RowAdd
        '
        Me.RowAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowAdd.Image = Global.TorneTix.My.Resources.Resources.ROWADDBOT_DK
        Me.RowAdd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.RowAdd.Name = "RowAdd"
        Me.RowAdd.Size = New System.Drawing.Size(23, 20)
        Me.RowAdd.Tag = "ROWADDBOT"
        Me.RowAdd.Text = "Add Row"
        '
        'RowDel
        '
        Me.RowDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RowDel.Image = Global.TorneTix.My.Resources.Resources.ROWDELBOT_DK
        Me.RowDel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.RowDel.Name = "RowDel"
        Me.RowDel.Size = New System.Drawing.Size(23, 20)
        Me.RowDel.Tag = "ROWDELBOT"
        Me.RowDel.Text = "Delete Row"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 23)
        '
        'FilLod
        '
        Me.FilLod.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FilLod.Image = Global.TorneTix.My.Resources.Resources.OPEN_DK
        Me.FilLod.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.FilLod.Name = "FilLod"
        Me.FilLod.Size = New System.Drawing.Size(23, 20)
        Me.FilLod.Tag = "OPEN"
        Me.FilLod.Text = "Load Table"
        '
        'FilSav
        '
        Me.FilSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FilSav.Image = Global.TorneTix.My.Resources.Resources.SAVE_DK
        Me.FilSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.FilSav.Name = "FilSav"
        Me.FilSav.Size = New System.Drawing.Size(23, 20)
        Me.FilSav.Tag = "SAVE"
        Me.FilSav.Text = "Save Table"
        '
        'TbrPrt
        '
        Me.TbrPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPrt.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.TbrPrt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrPrt.Name = "TbrPrt"
        Me.TbrPrt.Size = New System.Drawing.Size(23, 20)
        Me.TbrPrt.Tag = "PRINT"
        Me.TbrPrt.Text = "Print"
        '
        'TrnFrm
        '
        Me.TrnFrm.Controls.Add(Me.TrnLyo)
        Me.TrnFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrnFrm.Location = New System.Drawing.Point(3, 431)
        Me.TrnFrm.Name = "TrnFrm"
        Me.TrnFrm.Size = New System.Drawing.Size(367, 43)
        Me.TrnFrm.Text = "Transfer"
        '
        'TrnLyo
        '
        Me.TrnLyo.ColumnCount = 2
        Me.TrnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TrnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TrnLyo.Controls.Add(Me.PrpDat, 0, 0)
        Me.TrnLyo.Controls.Add(Me.DatPrp, 0, 0)
        Me.TrnLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrnLyo.Location = New System.Drawing.Point(3, 16)
        Me.TrnLyo.Margin = New System.Windows.Forms.Padding(0)
        Me.TrnLyo.Name = "TrnLyo"
        Me.TrnLyo.RowCount = 1
        Me.TrnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TrnLyo.Size = New System.Drawing.Size(361, 24)
        '
        'PrpDat
        '
        Me.PrpDat.AutoSize = True
        Me.PrpDat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrpDat.Location = New System.Drawing.Point(183, 3)
        Me.PrpDat.Name = "PrpDat"
        Me.PrpDat.Size = New System.Drawing.Size(175, 18)
        Me.PrpDat.Text = "Properties to Entity Data"
        '
        'DatPrp
        '
        Me.DatPrp.AutoSize = True
        Me.DatPrp.Checked = True
        Me.DatPrp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DatPrp.Location = New System.Drawing.Point(3, 3)
        Me.DatPrp.Name = "DatPrp"
        Me.DatPrp.Size = New System.Drawing.Size(174, 18)
        Me.DatPrp.Text = "Entity Data to Properties"
        '
        'EntDataProp
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(379, 516)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(395, 250)
        Me.Name = "EntDataProp"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Entity Data Property Exchange"
        Me.FrmLyo.ResumeLayout(False)
        Me.BtnLyo.ResumeLayout(False)
        Me.DatFrm.ResumeLayout(False)
        Me.DatFrm.PerformLayout()
        Me.TooStr.ResumeLayout(False)
        Me.TooStr.PerformLayout()
        Me.TrnFrm.ResumeLayout(False)
        Me.TrnLyo.ResumeLayout(False)
        Me.TrnLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WrkGrd As DataGridView
    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents BtnLyo As TableLayoutPanel
    Friend WithEvents Cancel As Button
    Friend WithEvents Accept As Button
    Friend WithEvents DatFrm As GroupBox
    Friend WithEvents TooStr As ToolStrip
    Friend WithEvents SelObj As ToolStripButton
    Friend WithEvents TblNam As ToolStripComboBox
    Friend WithEvents SepOne As ToolStripSeparator
    Friend WithEvents FilSav As ToolStripButton
    Friend WithEvents TbrPrt As ToolStripButton
    Friend WithEvents TrnFrm As GroupBox
    Friend WithEvents TrnLyo As TableLayoutPanel
    Friend WithEvents PrpDat As RadioButton
    Friend WithEvents DatPrp As RadioButton
    Friend WithEvents FilLod As ToolStripButton
    Friend WithEvents RowAdd As ToolStripButton
    Friend WithEvents RowDel As ToolStripButton
    Friend WithEvents SepTwo As ToolStripSeparator
    Friend WithEvents ShoHlp As Button
    Friend WithEvents DatFld As DataGridViewComboBoxColumn
    Friend WithEvents ObjPrp As DataGridViewComboBoxColumn
End Class
