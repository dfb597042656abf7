<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImgThumbReview
    Inherits System.Windows.Forms.UserControl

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
        Me.ThmLst = New System.Windows.Forms.ListView()
        Me.ThmTbr = New System.Windows.Forms.ToolStrip()
        Me.ThmScn = New System.Windows.Forms.ToolStripButton()
        Me.ThmClr = New System.Windows.Forms.ToolStripButton()
        Me.ThmSiz = New System.Windows.Forms.ToolStripComboBox()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.StaStr = New System.Windows.Forms.StatusStrip()
        Me.ThmCnt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ThmImg = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'ThmLst
        '
        Me.ThmLst.Name = "ThmLst"
        Me.ThmLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ThmLst.LargeImageList = Me.ThmImg
        Me.ThmLst.MultiSelect = False
        Me.ThmLst.ShowItemToolTips = True
        Me.ThmLst.View = System.Windows.Forms.View.LargeIcon
        '
        'ThmTbr
        '
        Me.ThmTbr.Name = "ThmTbr"
        Me.ThmTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        '
        'ThmScn
        '
        Me.ThmScn.Name = "ThmScn"
        Me.ThmScn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ThmScn.Text = "Scan"
        Me.ThmScn.ToolTipText = "Scan Drawing For Image Links"
        '
        'ThmClr
        '
        Me.ThmClr.Name = "ThmClr"
        Me.ThmClr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ThmClr.Text = "Clear"
        Me.ThmClr.ToolTipText = "Clear Thumbnails"
        '
        'ThmSiz
        '
        Me.ThmSiz.Name = "ThmSiz"
        Me.ThmSiz.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ThmSiz.Items.AddRange(New Object() {"48", "64", "96", "128", "192", "256"})
        Me.ThmSiz.ToolTipText = "Thumbnail Size"
        '
        'ShoHlp
        '
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ShoHlp.Text = "?"
        Me.ShoHlp.ToolTipText = "Show Help"
        '
        'StaStr
        '
        Me.StaStr.Name = "StaStr"
        '
        'ThmCnt
        '
        Me.ThmCnt.Name = "ThmCnt"
        Me.ThmCnt.Text = "0 Images"
        '
        'ThmImg
        '
        Me.ThmImg.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ThmImg.ImageSize = New System.Drawing.Size(96, 96)
        Me.Controls.Add(Me.ThmLst)
        Me.Controls.Add(Me.ThmTbr)
        Me.ThmTbr.Items.Add(Me.ThmScn)
        Me.ThmTbr.Items.Add(Me.ThmClr)
        Me.ThmTbr.Items.Add(Me.ThmSiz)
        Me.ThmTbr.Items.Add(Me.ShoHlp)
        Me.Controls.Add(Me.StaStr)
        Me.StaStr.Items.Add(Me.ThmCnt)
        '
        'ImgThumbReview
        '
        Me.ClientSize = New System.Drawing.Size(240, 400)
        Me.Name = "ImgThumbReview"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ThmLst As System.Windows.Forms.ListView
    Friend WithEvents ThmTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents ThmScn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ThmClr As System.Windows.Forms.ToolStripButton
    Friend WithEvents ThmSiz As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents StaStr As System.Windows.Forms.StatusStrip
    Friend WithEvents ThmCnt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ThmImg As System.Windows.Forms.ImageList
End Class
