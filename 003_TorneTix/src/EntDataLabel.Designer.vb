<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EntDataLabel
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
        Me.FldFrm = New System.Windows.Forms.GroupBox()
        Me.FldLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TblBar = New System.Windows.Forms.ToolStrip()
        Me.LstFld = New System.Windows.Forms.ToolStripButton()
        Me.FldAdd = New System.Windows.Forms.ToolStripButton()
        Me.TblOne = New System.Windows.Forms.ToolStripSeparator()
        Me.LstSrt = New System.Windows.Forms.ToolStripButton()
        Me.FldLst = New System.Windows.Forms.ListBox()
        Me.TblNam = New System.Windows.Forms.ComboBox()
        Me.LabFrm = New System.Windows.Forms.GroupBox()
        Me.LabLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LabBar = New System.Windows.Forms.ToolStrip()
        Me.Accept = New System.Windows.Forms.ToolStripButton()
        Me.DelOld = New System.Windows.Forms.ToolStripButton()
        Me.LblOne = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrNew = New System.Windows.Forms.ToolStripButton()
        Me.TbrLod = New System.Windows.Forms.ToolStripButton()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.DatTpl = New System.Windows.Forms.TextBox()
        Me.SplCon = New System.Windows.Forms.SplitContainer()
        Me.FldFrm.SuspendLayout()
        Me.FldLyo.SuspendLayout()
        Me.TblBar.SuspendLayout()
        Me.LabFrm.SuspendLayout()
        Me.LabLyo.SuspendLayout()
        Me.LabBar.SuspendLayout()
        Me.SplCon.Panel1.SuspendLayout()
        Me.SplCon.Panel2.SuspendLayout()
        Me.SplCon.SuspendLayout()
        Me.SuspendLayout()
        '
        'FldFrm
        '
        Me.FldFrm.Controls.Add(Me.FldLyo)
        Me.FldFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FldFrm.Location = New System.Drawing.Point(0, 0)
        Me.FldFrm.Name = "FldFrm"
        Me.FldFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.FldFrm.Size = New System.Drawing.Size(225, 435)
        Me.FldFrm.Text = "Table Fields"
        '
        'FldLyo
        '
        Me.FldLyo.AutoSize = True
        Me.FldLyo.ColumnCount = 2
        Me.FldLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FldLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FldLyo.Controls.Add(Me.TblBar, 1, 1)
        Me.FldLyo.Controls.Add(Me.FldLst, 0, 1)
        Me.FldLyo.Controls.Add(Me.TblNam, 0, 0)
        Me.FldLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FldLyo.Location = New System.Drawing.Point(6, 16)
        Me.FldLyo.Name = "FldLyo"
        Me.FldLyo.RowCount = 2
        Me.FldLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FldLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FldLyo.Size = New System.Drawing.Size(213, 413)
        '
        'TblBar
        '
        Me.TblBar.Dock = System.Windows.Forms.DockStyle.None
        Me.TblBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TblBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LstFld, Me.FldAdd, Me.TblOne, Me.LstSrt})
        Me.TblBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.TblBar.Location = New System.Drawing.Point(178, 32)
        Me.TblBar.Margin = New System.Windows.Forms.Padding(3)
        Me.TblBar.Name = "TblBar"
        Me.TblBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TblBar.Size = New System.Drawing.Size(32, 96)
        '
        'LstFld
        '
        Me.LstFld.CheckOnClick = True
        Me.LstFld.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LstFld.Image = Global.TorneTix.My.Resources.Resources.ETCETERA_DK
        Me.LstFld.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.LstFld.Name = "LstFld"
        Me.LstFld.Size = New System.Drawing.Size(30, 20)
        Me.LstFld.Tag = "ETCETERA"
        Me.LstFld.Text = "Add Field Names"
        '
        'FldAdd
        '
        Me.FldAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FldAdd.Image = Global.TorneTix.My.Resources.Resources.ADD_DK
        Me.FldAdd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.FldAdd.Name = "FldAdd"
        Me.FldAdd.Size = New System.Drawing.Size(30, 20)
        Me.FldAdd.Tag = "ADD"
        Me.FldAdd.Text = "Add to Template"
        '
        'TblOne
        '
        Me.TblOne.Name = "TblOne"
        Me.TblOne.Size = New System.Drawing.Size(30, 6)
        '
        'LstSrt
        '
        Me.LstSrt.CheckOnClick = True
        Me.LstSrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LstSrt.Image = Global.TorneTix.My.Resources.Resources.SORTASC_DK
        Me.LstSrt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.LstSrt.Name = "LstSrt"
        Me.LstSrt.Size = New System.Drawing.Size(30, 20)
        Me.LstSrt.Tag = "SORTASC"
        Me.LstSrt.Text = "Sorted"
        '
        'FldLst
        '
        Me.FldLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FldLst.FormattingEnabled = True
        Me.FldLst.Location = New System.Drawing.Point(3, 32)
        Me.FldLst.Name = "FldLst"
        Me.FldLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.FldLst.Size = New System.Drawing.Size(169, 378)
        '
        'TblNam
        '
        Me.TblNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TblNam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TblNam.FormattingEnabled = True
        Me.TblNam.Location = New System.Drawing.Point(3, 3)
        Me.TblNam.Margin = New System.Windows.Forms.Padding(3, 3, 3, 5)
        Me.TblNam.Name = "TblNam"
        Me.TblNam.Size = New System.Drawing.Size(169, 21)
        '
        'LabFrm
        '
        Me.LabFrm.Controls.Add(Me.LabLyo)
        Me.LabFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabFrm.Location = New System.Drawing.Point(0, 0)
        Me.LabFrm.Name = "LabFrm"
        Me.LabFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.LabFrm.Size = New System.Drawing.Size(389, 435)
        Me.LabFrm.Text = "Label Template"
        '
        'LabLyo
        '
        Me.LabLyo.ColumnCount = 1
        Me.LabLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LabLyo.Controls.Add(Me.LabBar, 0, 0)
        Me.LabLyo.Controls.Add(Me.DatTpl, 0, 1)
        Me.LabLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabLyo.Location = New System.Drawing.Point(6, 16)
        Me.LabLyo.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.LabLyo.Name = "LabLyo"
        Me.LabLyo.RowCount = 2
        Me.LabLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LabLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LabLyo.Size = New System.Drawing.Size(377, 413)
        '
        'LabBar
        '
        Me.LabBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.LabBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Accept, Me.DelOld, Me.LblOne, Me.TbrNew, Me.TbrLod, Me.TbrSav, Me.ShoHlp})
        Me.LabBar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.LabBar.Location = New System.Drawing.Point(3, 3)
        Me.LabBar.Margin = New System.Windows.Forms.Padding(3)
        Me.LabBar.Name = "LabBar"
        Me.LabBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.LabBar.Size = New System.Drawing.Size(371, 25)
        '
        'Accept
        '
        Me.Accept.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Accept.Image = Global.TorneTix.My.Resources.Resources.ACCEPT_DK
        Me.Accept.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(23, 22)
        Me.Accept.Tag = "ACCEPT"
        Me.Accept.Text = "Apply to Geometry"
        '
        'DelOld
        '
        Me.DelOld.CheckOnClick = True
        Me.DelOld.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DelOld.Image = Global.TorneTix.My.Resources.Resources.DELETE_DK
        Me.DelOld.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.DelOld.Name = "DelOld"
        Me.DelOld.Size = New System.Drawing.Size(23, 22)
        Me.DelOld.Tag = "DELETE"
        Me.DelOld.Text = "Delete Previous Labels"
        '
        'LblOne
        '
        Me.LblOne.Name = "LblOne"
        Me.LblOne.Size = New System.Drawing.Size(6, 25)
        '
        'TbrNew
        '
        Me.TbrNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrNew.Image = Global.TorneTix.My.Resources.Resources.NEW_DK
        Me.TbrNew.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrNew.Name = "TbrNew"
        Me.TbrNew.Size = New System.Drawing.Size(23, 22)
        Me.TbrNew.Tag = "NEW"
        Me.TbrNew.Text = "Clear Editor Contents"
        '
        'TbrLod
        '
        Me.TbrLod.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrLod.Image = Global.TorneTix.My.Resources.Resources.OPEN_DK
        Me.TbrLod.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrLod.Name = "TbrLod"
        Me.TbrLod.Size = New System.Drawing.Size(23, 22)
        Me.TbrLod.Tag = "OPEN"
        Me.TbrLod.Text = "Open Existing File"
        '
        'TbrSav
        '
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = Global.TorneTix.My.Resources.Resources.SAVE_DK
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(23, 22)
        Me.TbrSav.Tag = "SAVE"
        Me.TbrSav.Text = "Save Contents to File"
        '
        'ShoHlp
        '
        Me.ShoHlp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ShoHlp.Image = Global.TorneTix.My.Resources.Resources.HELP_DK
        Me.ShoHlp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(23, 22)
        Me.ShoHlp.Tag = "HELP"
        Me.ShoHlp.Text = "Show Help"
        '
        'DatTpl
        '
        Me.DatTpl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DatTpl.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DatTpl.Location = New System.Drawing.Point(3, 34)
        Me.DatTpl.Multiline = True
        Me.DatTpl.Name = "DatTpl"
        Me.DatTpl.Size = New System.Drawing.Size(371, 376)
        '
        'SplCon
        '
        Me.SplCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplCon.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplCon.Location = New System.Drawing.Point(3, 3)
        Me.SplCon.Name = "SplCon"
        '
        'SplCon.Panel1
        '
        Me.SplCon.Panel1.Controls.Add(Me.FldFrm)
        '
        'SplCon.Panel2
        '
        Me.SplCon.Panel2.Controls.Add(Me.LabFrm)
        Me.SplCon.Size = New System.Drawing.Size(618, 435)
        Me.SplCon.SplitterDistance = 225
        '
        'EntDataLabel
        '
        Me.ClientSize = New System.Drawing.Size(624, 441)
        Me.Controls.Add(Me.SplCon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(360, 200)
        Me.Name = "EntDataLabel"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Object Data Label"
        Me.FldFrm.ResumeLayout(False)
        Me.FldFrm.PerformLayout()
        Me.FldLyo.ResumeLayout(False)
        Me.FldLyo.PerformLayout()
        Me.TblBar.ResumeLayout(False)
        Me.TblBar.PerformLayout()
        Me.LabFrm.ResumeLayout(False)
        Me.LabLyo.ResumeLayout(False)
        Me.LabLyo.PerformLayout()
        Me.LabBar.ResumeLayout(False)
        Me.LabBar.PerformLayout()
        Me.SplCon.Panel1.ResumeLayout(False)
        Me.SplCon.Panel2.ResumeLayout(False)
        Me.SplCon.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FldFrm As GroupBox
    Friend WithEvents LabFrm As GroupBox
    Friend WithEvents DatTpl As TextBox
    Friend WithEvents SplCon As SplitContainer
    Friend WithEvents LabBar As ToolStrip
    Friend WithEvents TbrNew As ToolStripButton
    Friend WithEvents TbrSav As ToolStripButton
    Friend WithEvents TbrLod As ToolStripButton
    Friend WithEvents FldLyo As TableLayoutPanel
    Friend WithEvents TblNam As ComboBox
    Friend WithEvents LabLyo As TableLayoutPanel
    Friend WithEvents LblOne As ToolStripSeparator
    Friend WithEvents ShoHlp As ToolStripButton
    Friend WithEvents FldLst As ListBox
    Friend WithEvents TblBar As ToolStrip
    Friend WithEvents FldAdd As ToolStripButton
    Friend WithEvents TblOne As ToolStripSeparator
    Friend WithEvents LstSrt As ToolStripButton
    Friend WithEvents Accept As ToolStripButton
    Friend WithEvents LstFld As ToolStripButton
    Friend WithEvents DelOld As ToolStripButton
End Class
