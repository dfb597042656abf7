<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AliBlkPlace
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
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AliBlkPlace))
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.WrkGrd = New System.Windows.Forms.DataGridView()
        Me.InsBlk = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InsSta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InsOfs = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InsScl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InsRot = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InsLay = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InsAtt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RanBar = New System.Windows.Forms.ToolStrip()
        Me.DatLod = New System.Windows.Forms.ToolStripButton()
        Me.DatSav = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.AliLst = New System.Windows.Forms.ToolStripComboBox()
        Me.AliPik = New System.Windows.Forms.ToolStripButton()
        Me.BlkLst = New System.Windows.Forms.ToolStripComboBox()
        Me.SelBlk = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrPst = New System.Windows.Forms.ToolStripButton()
        Me.SepThr = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrBro = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.SepFou = New System.Windows.Forms.ToolStripSeparator()
        Me.DelOld = New System.Windows.Forms.ToolStripButton()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.FrmLyo.SuspendLayout()
        Me.RanBar.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 664.0!))
        Me.FrmLyo.Controls.Add(Me.WrkGrd, 0, 1)
        Me.FrmLyo.Controls.Add(Me.RanBar, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(678, 433)
        '
        'WrkGrd
        '
        Me.WrkGrd.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.WrkGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.WrkGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.WrkGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.WrkGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.InsBlk, Me.InsSta, Me.InsOfs, Me.InsScl, Me.InsRot, Me.InsLay, Me.InsAtt})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.WrkGrd.DefaultCellStyle = DataGridViewCellStyle1
        Me.WrkGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WrkGrd.Location = New System.Drawing.Point(3, 29)
        Me.WrkGrd.Name = "WrkGrd"
        Me.WrkGrd.RowHeadersWidth = 26
        Me.WrkGrd.RowTemplate.Height = 18
        Me.WrkGrd.Size = New System.Drawing.Size(672, 362)
        '
        'InsBlk
        '
        Me.InsBlk.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.InsBlk.DefaultCellStyle = DataGridViewCellStyle7
        Me.InsBlk.HeaderText = "Block"
        Me.InsBlk.Name = "InsBlk"
        Me.InsBlk.Width = 56
        '
        'InsSta
        '
        Me.InsSta.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight
        Me.InsSta.DefaultCellStyle = DataGridViewCellStyle8
        Me.InsSta.HeaderText = "Station"
        Me.InsSta.Name = "InsSta"
        Me.InsSta.Width = 66
        '
        'InsOfs
        '
        Me.InsOfs.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight
        Me.InsOfs.DefaultCellStyle = DataGridViewCellStyle9
        Me.InsOfs.HeaderText = "Offset"
        Me.InsOfs.Name = "InsOfs"
        Me.InsOfs.Width = 63
        '
        'InsScl
        '
        Me.InsScl.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight
        Me.InsScl.DefaultCellStyle = DataGridViewCellStyle10
        Me.InsScl.HeaderText = "Scale"
        Me.InsScl.Name = "InsScl"
        Me.InsScl.Width = 57
        '
        'InsRot
        '
        Me.InsRot.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight
        Me.InsRot.DefaultCellStyle = DataGridViewCellStyle2
        Me.InsRot.HeaderText = "Rotation"
        Me.InsRot.Name = "InsRot"
        Me.InsRot.Width = 73
        '
        'InsLay
        '
        Me.InsLay.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.InsLay.DefaultCellStyle = DataGridViewCellStyle3
        Me.InsLay.HeaderText = "Layer"
        Me.InsLay.Name = "InsLay"
        Me.InsLay.Width = 59
        '
        'InsAtt
        '
        Me.InsAtt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.InsAtt.DefaultCellStyle = DataGridViewCellStyle4
        Me.InsAtt.HeaderText = "Attributes"
        Me.InsAtt.Name = "InsAtt"
        '
        'RanBar
        '
        Me.RanBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RanBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.RanBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DatLod, Me.DatSav, Me.SepOne, Me.AliLst, Me.AliPik, Me.BlkLst, Me.SelBlk, Me.SepTwo, Me.TbrCpy, Me.TbrPst, Me.SepThr, Me.TbrBro, Me.TbrExl, Me.TbrWrd, Me.SepFou, Me.DelOld, Me.ShoHlp})
        Me.RanBar.Location = New System.Drawing.Point(0, 0)
        Me.RanBar.Name = "RanBar"
        Me.RanBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.RanBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.RanBar.Size = New System.Drawing.Size(678, 26)
        '
        'DatLod
        '
        Me.DatLod.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DatLod.Image = Global.TorneTix.My.Resources.Resources.OPEN_DK
        Me.DatLod.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DatLod.Name = "DatLod"
        Me.DatLod.Size = New System.Drawing.Size(23, 20)
        Me.DatLod.Tag = "OPEN"
        Me.DatLod.Text = "Open File"
        '
        'DatSav
        '
        Me.DatSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DatSav.Image = Global.TorneTix.My.Resources.Resources.SAVE_DK
        Me.DatSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DatSav.Name = "DatSav"
        Me.DatSav.Size = New System.Drawing.Size(23, 20)
        Me.DatSav.Tag = "SAVE"
        Me.DatSav.Text = "Save File"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 23)
        '
        'AliLst
        '
        Me.AliLst.AutoSize = False
        Me.AliLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AliLst.Name = "AliLst"
        Me.AliLst.Size = New System.Drawing.Size(180, 23)
        Me.AliLst.Sorted = True
        '
        'AliPik
        '
        Me.AliPik.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AliPik.Image = Global.TorneTix.My.Resources.Resources.RECTDASH_DK
        Me.AliPik.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AliPik.Name = "AliPik"
        Me.AliPik.Size = New System.Drawing.Size(23, 20)
        Me.AliPik.Tag = "RECTDASH"
        Me.AliPik.Text = "Select in Drawing"
        '
        'BlkLst
        '
        Me.BlkLst.AutoSize = False
        Me.BlkLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BlkLst.Name = "BlkLst"
        Me.BlkLst.Size = New System.Drawing.Size(180, 23)
        Me.BlkLst.Sorted = True
        '
        'SelBlk
        '
        Me.SelBlk.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelBlk.Image = Global.TorneTix.My.Resources.Resources.PICKOBJ_DK
        Me.SelBlk.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SelBlk.Name = "SelBlk"
        Me.SelBlk.Size = New System.Drawing.Size(23, 20)
        Me.SelBlk.Tag = "PICKOBJ"
        Me.SelBlk.Text = "Insert Block Name"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(6, 23)
        '
        'TbrCpy
        '
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = Global.TorneTix.My.Resources.Resources.COPY_DK
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(23, 20)
        Me.TbrCpy.Tag = "COPY"
        Me.TbrCpy.Text = "Copy"
        '
        'TbrPst
        '
        Me.TbrPst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPst.Image = Global.TorneTix.My.Resources.Resources.PASTE_DK
        Me.TbrPst.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrPst.Name = "TbrPst"
        Me.TbrPst.Size = New System.Drawing.Size(23, 20)
        Me.TbrPst.Tag = "PASTE"
        Me.TbrPst.Text = "Paste from Clipboard"
        '
        'SepThr
        '
        Me.SepThr.Name = "SepThr"
        Me.SepThr.Size = New System.Drawing.Size(6, 23)
        '
        'TbrBro
        '
        Me.TbrBro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrBro.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.TbrBro.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrBro.Name = "TbrBro"
        Me.TbrBro.Size = New System.Drawing.Size(23, 20)
        Me.TbrBro.Tag = "PRINT"
        Me.TbrBro.Text = "Display in Browser"
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = Global.TorneTix.My.Resources.Resources.EXCEL_DK
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(23, 20)
        Me.TbrExl.Tag = "EXCEL"
        Me.TbrExl.Text = "Export to Excel"
        '
        'TbrWrd
        '
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = Global.TorneTix.My.Resources.Resources.WORD_DK
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(23, 20)
        Me.TbrWrd.Tag = "WORD"
        Me.TbrWrd.Text = "Send to Word"
        '
        'SepFou
        '
        Me.SepFou.Name = "SepFou"
        Me.SepFou.Size = New System.Drawing.Size(6, 23)
        '
        'DelOld
        '
        Me.DelOld.Checked = True
        Me.DelOld.CheckOnClick = True
        Me.DelOld.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DelOld.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DelOld.Image = Global.TorneTix.My.Resources.Resources.DELETE_DK
        Me.DelOld.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DelOld.Name = "DelOld"
        Me.DelOld.Size = New System.Drawing.Size(23, 20)
        Me.DelOld.Tag = "DELETE"
        Me.DelOld.Text = "Delete Old Geometry"
        '
        'ShoHlp
        '
        Me.ShoHlp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = Global.TorneTix.My.Resources.Resources.HELP_DK
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(23, 20)
        Me.ShoHlp.Tag = "HELP"
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnLyo.AutoSize = True
        Me.BtnLyo.ColumnCount = 2
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(261, 397)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(156, 33)
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(81, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(72, 27)
        Me.Cancel.Text = "Cancel"
        '
        'Accept
        '
        Me.Accept.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(72, 27)
        Me.Accept.Text = "OK"
        '
        'AliBlkPlace
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(684, 436)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(640, 180)
        Me.Name = "AliBlkPlace"
        Me.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Alignment Block Place"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.RanBar.ResumeLayout(False)
        Me.RanBar.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents BtnLyo As TableLayoutPanel
    Friend WithEvents Cancel As Button
    Friend WithEvents Accept As Button
    Friend WithEvents WrkGrd As DataGridView
    Friend WithEvents RanBar As ToolStrip
    Friend WithEvents AliLst As ToolStripComboBox
    Friend WithEvents AliPik As ToolStripButton
    Friend WithEvents BlkLst As ToolStripComboBox
    Friend WithEvents SelBlk As ToolStripButton
    Friend WithEvents SepOne As ToolStripSeparator
    Friend WithEvents DatLod As ToolStripButton
    Friend WithEvents DatSav As ToolStripButton
    Friend WithEvents SepTwo As ToolStripSeparator
    Friend WithEvents TbrPst As ToolStripButton
    Friend WithEvents TbrCpy As ToolStripButton
    Friend WithEvents TbrExl As ToolStripButton
    Friend WithEvents SepFou As ToolStripSeparator
    Friend WithEvents DelOld As ToolStripButton
    Friend WithEvents TbrWrd As ToolStripButton
    Friend WithEvents SepThr As ToolStripSeparator
    Friend WithEvents TbrBro As ToolStripButton
    Friend WithEvents InsBlk As DataGridViewTextBoxColumn
    Friend WithEvents InsSta As DataGridViewTextBoxColumn
    Friend WithEvents InsOfs As DataGridViewTextBoxColumn
    Friend WithEvents InsScl As DataGridViewTextBoxColumn
    Friend WithEvents InsRot As DataGridViewTextBoxColumn
    Friend WithEvents InsLay As DataGridViewTextBoxColumn
    Friend WithEvents InsAtt As DataGridViewTextBoxColumn
    Friend WithEvents ShoHlp As ToolStripButton
End Class
