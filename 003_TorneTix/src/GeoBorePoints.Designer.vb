<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GeoBorePoints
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
        Dim RscMng As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GeoBorePoints))
        Me.CorLst = New System.Windows.Forms.ListBox
        Me.Accept = New System.Windows.Forms.Button
        Me.Cancel = New System.Windows.Forms.Button
        Me.CorTbr = New System.Windows.Forms.ToolStrip
        Me.SelDwg = New System.Windows.Forms.ToolStripButton
        Me.CorAll = New System.Windows.Forms.ToolStripButton
        Me.CorNon = New System.Windows.Forms.ToolStripButton
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel
        Me.ShoHlp = New System.Windows.Forms.Button
        Me.PrmFrm = New System.Windows.Forms.GroupBox
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel
        Me.SepPts = New System.Windows.Forms.RadioButton
        Me.ConStr = New System.Windows.Forms.RadioButton
        Me.DelOld = New System.Windows.Forms.CheckBox
        Me.CorFrm = New System.Windows.Forms.GroupBox
        Me.FldFrm = New System.Windows.Forms.GroupBox
        Me.FldLst = New System.Windows.Forms.ListBox
        Me.FldTbr = New System.Windows.Forms.ToolStrip
        Me.FldAll = New System.Windows.Forms.ToolStripButton
        Me.FldNon = New System.Windows.Forms.ToolStripButton
        Me.CorTbr.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.CorFrm.SuspendLayout()
        Me.FldFrm.SuspendLayout()
        Me.FldTbr.SuspendLayout()
        Me.SuspendLayout()
        '
        'CorLst
        '
        Me.CorLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CorLst.FormattingEnabled = True
        Me.CorLst.Location = New System.Drawing.Point(6, 41)
        Me.CorLst.Name = "CorLst"
        Me.CorLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.CorLst.Size = New System.Drawing.Size(140, 208)
        '
        'Accept
        '
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(75, 27)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Location = New System.Drawing.Point(84, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(75, 27)
        Me.Cancel.Text = "Cancel"
        '
        'CorTbr
        '
        Me.CorTbr.GripMargin = New System.Windows.Forms.Padding(0)
        Me.CorTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.CorTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelDwg, Me.CorAll, Me.CorNon})
        Me.CorTbr.Location = New System.Drawing.Point(6, 16)
        Me.CorTbr.Name = "CorTbr"
        Me.CorTbr.Padding = New System.Windows.Forms.Padding(0)
        Me.CorTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.CorTbr.Size = New System.Drawing.Size(140, 25)
        '
        'SelDwg
        '
        Me.SelDwg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelDwg.Image = Global.TorneTix.My.Resources.Resources.PICKOBJ_DK
        Me.SelDwg.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SelDwg.Name = "SelDwg"
        Me.SelDwg.Size = New System.Drawing.Size(23, 22)
        Me.SelDwg.Tag = "PICKOBJ"
        Me.SelDwg.Text = "Select in Drawing"
        '
        'CorAll
        '
        Me.CorAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CorAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.CorAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CorAll.Name = "CorAll"
        Me.CorAll.Size = New System.Drawing.Size(23, 22)
        Me.CorAll.Tag = "CHECK1"
        Me.CorAll.Text = "Select All"
        '
        'CorNon
        '
        Me.CorNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CorNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.CorNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.CorNon.Name = "CorNon"
        Me.CorNon.Size = New System.Drawing.Size(23, 22)
        Me.CorNon.Tag = "CHECK0"
        Me.CorNon.Text = "Clear All"
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.CorFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.FldFrm, 1, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 0)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.Size = New System.Drawing.Size(316, 370)
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnLyo.ColumnCount = 3
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(36, 334)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(244, 33)
        '
        'ShoHlp
        '
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.Location = New System.Drawing.Point(165, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(76, 27)
        Me.ShoHlp.Text = "Help ..."
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = True
        Me.FrmLyo.SetColumnSpan(Me.PrmFrm, 2)
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Location = New System.Drawing.Point(3, 264)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.PrmFrm.Size = New System.Drawing.Size(310, 64)
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.ColumnCount = 2
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.PrmLyo.Controls.Add(Me.SepPts, 0, 1)
        Me.PrmLyo.Controls.Add(Me.ConStr, 0, 0)
        Me.PrmLyo.Controls.Add(Me.DelOld, 1, 0)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(6, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 2
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.PrmLyo.Size = New System.Drawing.Size(298, 42)
        '
        'SepPts
        '
        Me.SepPts.AutoSize = True
        Me.SepPts.Location = New System.Drawing.Point(3, 23)
        Me.SepPts.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.SepPts.Name = "SepPts"
        Me.SepPts.Size = New System.Drawing.Size(166, 17)
        Me.SepPts.Text = "Separate Points Per Item Elev"
        '
        'ConStr
        '
        Me.ConStr.AutoSize = True
        Me.ConStr.Location = New System.Drawing.Point(3, 2)
        Me.ConStr.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ConStr.Name = "ConStr"
        Me.ConStr.Size = New System.Drawing.Size(156, 17)
        Me.ConStr.Text = "Consolidate by Strata Name"
        '
        'DelOld
        '
        Me.DelOld.AutoSize = True
        Me.DelOld.Location = New System.Drawing.Point(175, 2)
        Me.DelOld.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.DelOld.Name = "DelOld"
        Me.DelOld.Size = New System.Drawing.Size(96, 17)
        Me.DelOld.Text = "Delete Existing"
        '
        'CorFrm
        '
        Me.CorFrm.Controls.Add(Me.CorLst)
        Me.CorFrm.Controls.Add(Me.CorTbr)
        Me.CorFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CorFrm.Location = New System.Drawing.Point(3, 3)
        Me.CorFrm.Name = "CorFrm"
        Me.CorFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.CorFrm.Size = New System.Drawing.Size(152, 255)
        Me.CorFrm.Text = "Holes Found"
        '
        'FldFrm
        '
        Me.FldFrm.Controls.Add(Me.FldLst)
        Me.FldFrm.Controls.Add(Me.FldTbr)
        Me.FldFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FldFrm.Location = New System.Drawing.Point(161, 3)
        Me.FldFrm.Name = "FldFrm"
        Me.FldFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.FldFrm.Size = New System.Drawing.Size(152, 255)
        Me.FldFrm.Text = "Fields"
        '
        'FldLst
        '
        Me.FldLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FldLst.FormattingEnabled = True
        Me.FldLst.Location = New System.Drawing.Point(6, 41)
        Me.FldLst.Name = "FldLst"
        Me.FldLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.FldLst.Size = New System.Drawing.Size(140, 208)
        '
        'FldTbr
        '
        Me.FldTbr.GripMargin = New System.Windows.Forms.Padding(0)
        Me.FldTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.FldTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FldAll, Me.FldNon})
        Me.FldTbr.Location = New System.Drawing.Point(6, 16)
        Me.FldTbr.Name = "FldTbr"
        Me.FldTbr.Padding = New System.Windows.Forms.Padding(0)
        Me.FldTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.FldTbr.Size = New System.Drawing.Size(140, 25)
        '
        'FldAll
        '
        Me.FldAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FldAll.Image = Global.TorneTix.My.Resources.Resources.CHECK1_DK
        Me.FldAll.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.FldAll.Name = "FldAll"
        Me.FldAll.Size = New System.Drawing.Size(23, 22)
        Me.FldAll.Tag = "CHECK1"
        Me.FldAll.Text = "Select All"
        '
        'FldNon
        '
        Me.FldNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FldNon.Image = Global.TorneTix.My.Resources.Resources.CHECK0_DK
        Me.FldNon.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.FldNon.Name = "FldNon"
        Me.FldNon.Size = New System.Drawing.Size(23, 22)
        Me.FldNon.Tag = "CHECK0"
        Me.FldNon.Text = "Clear All"
        '
        'GeoBorePoints
        '
        Me.ClientSize = New System.Drawing.Size(322, 370)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(330, 400)
        Me.Name = "GeoBorePoints"
        Me.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Borehole Data Points"
        Me.CorTbr.ResumeLayout(False)
        Me.CorTbr.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.CorFrm.ResumeLayout(False)
        Me.CorFrm.PerformLayout()
        Me.FldFrm.ResumeLayout(False)
        Me.FldFrm.PerformLayout()
        Me.FldTbr.ResumeLayout(False)
        Me.FldTbr.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CorLst As System.Windows.Forms.ListBox
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents CorTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents SelDwg As System.Windows.Forms.ToolStripButton
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Public WithEvents CorFrm As System.Windows.Forms.GroupBox
    Friend WithEvents FldFrm As System.Windows.Forms.GroupBox
    Friend WithEvents FldLst As System.Windows.Forms.ListBox
    Friend WithEvents FldTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents FldAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents FldNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents CorAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents CorNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents DelOld As System.Windows.Forms.CheckBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SepPts As System.Windows.Forms.RadioButton
    Friend WithEvents ConStr As System.Windows.Forms.RadioButton
End Class
