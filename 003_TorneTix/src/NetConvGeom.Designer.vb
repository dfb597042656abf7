<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class NetConvGeom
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
    Me.components = New System.ComponentModel.Container()
    Me.SelObj = New System.Windows.Forms.Button()
    Me.ResStr = New System.Windows.Forms.Label()
    Me.Accept = New System.Windows.Forms.Button()
    Me.Cancel = New System.Windows.Forms.Button()
    Me.PrmFrm = New System.Windows.Forms.GroupBox()
    Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.IntLbl = New System.Windows.Forms.Label()
    Me.SurLab = New System.Windows.Forms.Label()
    Me.DepLst = New System.Windows.Forms.ComboBox()
    Me.SizLst = New System.Windows.Forms.ComboBox()
    Me.SurLst = New System.Windows.Forms.ListBox()
    Me.VerLbl = New System.Windows.Forms.Label()
    Me.DepDef = New System.Windows.Forms.TextBox()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.SizDef = New System.Windows.Forms.TextBox()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.NetLst = New System.Windows.Forms.ComboBox()
    Me.StyLst = New System.Windows.Forms.ComboBox()
    Me.DepUni = New System.Windows.Forms.Label()
    Me.ShoHlp = New System.Windows.Forms.Button()
    Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.ObjFrm = New System.Windows.Forms.GroupBox()
    Me.ObjLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.DelSrc = New System.Windows.Forms.CheckBox()
    Me.TooTip = New System.Windows.Forms.ToolTip(Me.components)
    Me.SizUni = New System.Windows.Forms.Label()
    Me.PrmFrm.SuspendLayout()
    Me.PrmLyo.SuspendLayout()
    Me.FrmLyo.SuspendLayout()
    Me.BtnLyo.SuspendLayout()
    Me.ObjFrm.SuspendLayout()
    Me.ObjLyo.SuspendLayout()
    Me.SuspendLayout()
    '
    'SelObj
    '
    Me.SelObj.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.SelObj.AutoSize = True
    Me.SelObj.Location = New System.Drawing.Point(3, 0)
    Me.SelObj.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
    Me.SelObj.Name = "SelObj"
    Me.SelObj.Size = New System.Drawing.Size(81, 23)
    Me.SelObj.Text = "< Select"
    '
    'ResStr
    '
    Me.ResStr.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ResStr.AutoSize = True
    Me.ResStr.Location = New System.Drawing.Point(90, 5)
    Me.ResStr.Name = "ResStr"
    Me.ResStr.Size = New System.Drawing.Size(163, 13)
    Me.ResStr.Text = "(0) Objects"
    Me.ResStr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Accept
    '
    Me.Accept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Accept.Enabled = False
    Me.Accept.Location = New System.Drawing.Point(3, 3)
    Me.Accept.Name = "Accept"
    Me.Accept.Size = New System.Drawing.Size(61, 26)
    Me.Accept.Text = "OK"
    '
    'Cancel
    '
    Me.Cancel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Cancel.Location = New System.Drawing.Point(70, 3)
    Me.Cancel.Name = "Cancel"
    Me.Cancel.Size = New System.Drawing.Size(61, 26)
    Me.Cancel.Text = "Cancel"
    '
    'PrmFrm
    '
    Me.PrmFrm.AutoSize = True
    Me.PrmFrm.Controls.Add(Me.PrmLyo)
    Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PrmFrm.Location = New System.Drawing.Point(3, 74)
    Me.PrmFrm.Name = "PrmFrm"
    Me.PrmFrm.Size = New System.Drawing.Size(262, 194)
    Me.PrmFrm.Text = "Parameters"
    '
    'PrmLyo
    '
    Me.PrmLyo.AutoSize = True
    Me.PrmLyo.ColumnCount = 5
    Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 65.0!))
    Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
    Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.PrmLyo.Controls.Add(Me.Label4, 0, 4)
    Me.PrmLyo.Controls.Add(Me.Label1, 0, 3)
    Me.PrmLyo.Controls.Add(Me.IntLbl, 0, 2)
    Me.PrmLyo.Controls.Add(Me.SurLab, 0, 0)
    Me.PrmLyo.Controls.Add(Me.DepLst, 1, 2)
    Me.PrmLyo.Controls.Add(Me.SizLst, 1, 3)
    Me.PrmLyo.Controls.Add(Me.SurLst, 1, 0)
    Me.PrmLyo.Controls.Add(Me.VerLbl, 2, 2)
    Me.PrmLyo.Controls.Add(Me.DepDef, 3, 2)
    Me.PrmLyo.Controls.Add(Me.Label2, 2, 3)
    Me.PrmLyo.Controls.Add(Me.SizDef, 3, 3)
    Me.PrmLyo.Controls.Add(Me.Label3, 0, 1)
    Me.PrmLyo.Controls.Add(Me.NetLst, 1, 1)
    Me.PrmLyo.Controls.Add(Me.StyLst, 1, 4)
    Me.PrmLyo.Controls.Add(Me.DepUni, 4, 2)
    Me.PrmLyo.Controls.Add(Me.SizUni, 4, 3)
    Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
    Me.PrmLyo.Name = "PrmLyo"
    Me.PrmLyo.RowCount = 5
    Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.PrmLyo.Size = New System.Drawing.Size(256, 175)
    '
    'Label4
    '
    Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.Label4.AutoSize = True
    Me.Label4.Location = New System.Drawing.Point(27, 156)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(57, 13)
    Me.Label4.Text = "Pipe Style:"
    Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'Label1
    '
    Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(30, 131)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(54, 13)
    Me.Label1.Text = "Pipe Size:"
    Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'IntLbl
    '
    Me.IntLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.IntLbl.AutoSize = True
    Me.IntLbl.Location = New System.Drawing.Point(21, 106)
    Me.IntLbl.Name = "IntLbl"
    Me.IntLbl.Size = New System.Drawing.Size(63, 13)
    Me.IntLbl.Text = "Pipe Depth:"
    Me.IntLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'SurLab
    '
    Me.SurLab.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.SurLab.AutoSize = True
    Me.SurLab.Location = New System.Drawing.Point(37, 6)
    Me.SurLab.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
    Me.SurLab.Name = "SurLab"
    Me.SurLab.Size = New System.Drawing.Size(47, 13)
    Me.SurLab.Text = "Surface:"
    Me.SurLab.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'DepLst
    '
    Me.DepLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.DepLst.BackColor = System.Drawing.SystemColors.Window
    Me.DepLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.DepLst.Location = New System.Drawing.Point(90, 102)
    Me.DepLst.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.DepLst.Name = "DepLst"
    Me.DepLst.Size = New System.Drawing.Size(59, 21)
    Me.DepLst.Sorted = True
    Me.TooTip.SetToolTip(Me.DepLst, "Depth Data Field - Select Objects First")
    '
    'SizLst
    '
    Me.SizLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.SizLst.BackColor = System.Drawing.SystemColors.Window
    Me.SizLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.SizLst.Location = New System.Drawing.Point(90, 127)
    Me.SizLst.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.SizLst.Name = "SizLst"
    Me.SizLst.Size = New System.Drawing.Size(59, 21)
    Me.SizLst.Sorted = True
    Me.TooTip.SetToolTip(Me.SizLst, "Size Data Field - Select Objects First")
    '
    'SurLst
    '
    Me.SurLst.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.PrmLyo.SetColumnSpan(Me.SurLst, 3)
    Me.SurLst.FormattingEnabled = True
    Me.SurLst.Location = New System.Drawing.Point(90, 2)
    Me.SurLst.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.SurLst.Name = "SurLst"
    Me.SurLst.Size = New System.Drawing.Size(144, 69)
    Me.SurLst.Sorted = True
    '
    'VerLbl
    '
    Me.VerLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.VerLbl.AutoSize = True
    Me.VerLbl.Location = New System.Drawing.Point(155, 106)
    Me.VerLbl.Name = "VerLbl"
    Me.VerLbl.Size = New System.Drawing.Size(44, 13)
    Me.VerLbl.Text = "Default:"
    Me.VerLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'DepDef
    '
    Me.DepDef.AcceptsReturn = True
    Me.DepDef.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.DepDef.BackColor = System.Drawing.SystemColors.Window
    Me.DepDef.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.DepDef.Location = New System.Drawing.Point(205, 102)
    Me.DepDef.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.DepDef.MaxLength = 0
    Me.DepDef.Name = "DepDef"
    Me.DepDef.Size = New System.Drawing.Size(29, 20)
    Me.DepDef.Text = "0.00"
    Me.DepDef.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.TooTip.SetToolTip(Me.DepDef, "Value to use if depth field missing.")
    '
    'Label2
    '
    Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(155, 131)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(44, 13)
    Me.Label2.Text = "Default:"
    Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'SizDef
    '
    Me.SizDef.AcceptsReturn = True
    Me.SizDef.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.SizDef.BackColor = System.Drawing.SystemColors.Window
    Me.SizDef.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.SizDef.Location = New System.Drawing.Point(205, 127)
    Me.SizDef.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.SizDef.MaxLength = 0
    Me.SizDef.Name = "SizDef"
    Me.SizDef.Size = New System.Drawing.Size(29, 20)
    Me.SizDef.Text = "0.00"
    Me.SizDef.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.TooTip.SetToolTip(Me.SizDef, "Value to use if size field missing.")
    '
    'Label3
    '
    Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(3, 81)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(81, 13)
    Me.Label3.Text = "Network Name:"
    Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'NetLst
    '
    Me.NetLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.PrmLyo.SetColumnSpan(Me.NetLst, 3)
    Me.NetLst.FormattingEnabled = True
    Me.NetLst.Location = New System.Drawing.Point(90, 77)
    Me.NetLst.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.NetLst.Name = "NetLst"
    Me.NetLst.Size = New System.Drawing.Size(144, 21)
    Me.NetLst.Sorted = True
    '
    'StyLst
    '
    Me.StyLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.PrmLyo.SetColumnSpan(Me.StyLst, 3)
    Me.StyLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.StyLst.FormattingEnabled = True
    Me.StyLst.Location = New System.Drawing.Point(90, 152)
    Me.StyLst.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.StyLst.Name = "StyLst"
    Me.StyLst.Size = New System.Drawing.Size(144, 21)
    Me.StyLst.Sorted = True
    '
    'DepUni
    '
    Me.DepUni.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.DepUni.AutoSize = True
    Me.DepUni.Location = New System.Drawing.Point(240, 106)
    Me.DepUni.Name = "DepUni"
    Me.DepUni.Size = New System.Drawing.Size(13, 13)
    Me.DepUni.Text = "?"
    Me.DepUni.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'ShoHlp
    '
    Me.ShoHlp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ShoHlp.Location = New System.Drawing.Point(137, 3)
    Me.ShoHlp.Name = "ShoHlp"
    Me.ShoHlp.Size = New System.Drawing.Size(62, 26)
    Me.ShoHlp.Text = "Help ..."
    '
    'FrmLyo
    '
    Me.FrmLyo.AutoSize = True
    Me.FrmLyo.ColumnCount = 1
    Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
    Me.FrmLyo.Controls.Add(Me.ObjFrm, 0, 0)
    Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 1)
    Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
    Me.FrmLyo.Name = "FrmLyo"
    Me.FrmLyo.RowCount = 3
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.FrmLyo.Size = New System.Drawing.Size(268, 309)
    '
    'BtnLyo
    '
    Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
    Me.BtnLyo.ColumnCount = 3
    Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
    Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
    Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
    Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
    Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
    Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
    Me.BtnLyo.Location = New System.Drawing.Point(33, 274)
    Me.BtnLyo.Name = "BtnLyo"
    Me.BtnLyo.RowCount = 1
    Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.BtnLyo.Size = New System.Drawing.Size(202, 32)
    '
    'ObjFrm
    '
    Me.ObjFrm.Controls.Add(Me.ObjLyo)
    Me.ObjFrm.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ObjFrm.Location = New System.Drawing.Point(3, 3)
    Me.ObjFrm.Name = "ObjFrm"
    Me.ObjFrm.Size = New System.Drawing.Size(262, 65)
    Me.ObjFrm.Text = "Objects"
    '
    'ObjLyo
    '
    Me.ObjLyo.AutoSize = True
    Me.ObjLyo.ColumnCount = 2
    Me.ObjLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.ObjLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ObjLyo.Controls.Add(Me.SelObj, 0, 0)
    Me.ObjLyo.Controls.Add(Me.ResStr, 1, 0)
    Me.ObjLyo.Controls.Add(Me.DelSrc, 1, 1)
    Me.ObjLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ObjLyo.Location = New System.Drawing.Point(3, 16)
    Me.ObjLyo.Name = "ObjLyo"
    Me.ObjLyo.RowCount = 2
    Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.ObjLyo.Size = New System.Drawing.Size(256, 46)
    '
    'DelSrc
    '
    Me.DelSrc.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.DelSrc.AutoSize = True
    Me.DelSrc.Location = New System.Drawing.Point(90, 26)
    Me.DelSrc.Name = "DelSrc"
    Me.DelSrc.Size = New System.Drawing.Size(142, 17)
    Me.DelSrc.Text = "Delete Source Geometry"
    '
    'SizUni
    '
    Me.SizUni.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.SizUni.AutoSize = True
    Me.SizUni.Location = New System.Drawing.Point(240, 131)
    Me.SizUni.Name = "SizUni"
    Me.SizUni.Size = New System.Drawing.Size(13, 13)
    Me.SizUni.Text = "?"
    Me.SizUni.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'NetConvGeom
    '
    Me.AcceptButton = Me.Accept
    Me.CancelButton = Me.Cancel
    Me.ClientSize = New System.Drawing.Size(274, 315)
    Me.Controls.Add(Me.FrmLyo)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.MinimumSize = New System.Drawing.Size(290, 350)
    Me.Name = "NetConvGeom"
    Me.Padding = New System.Windows.Forms.Padding(3)
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Network Convert Objects"
    Me.PrmFrm.ResumeLayout(False)
    Me.PrmFrm.PerformLayout()
    Me.PrmLyo.ResumeLayout(False)
    Me.PrmLyo.PerformLayout()
    Me.FrmLyo.ResumeLayout(False)
    Me.FrmLyo.PerformLayout()
    Me.BtnLyo.ResumeLayout(False)
    Me.ObjFrm.ResumeLayout(False)
    Me.ObjFrm.PerformLayout()
    Me.ObjLyo.ResumeLayout(False)
    Me.ObjLyo.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

  Public WithEvents SelObj As Button
  Public WithEvents ResStr As Label
  Public WithEvents Accept As Button
  Public WithEvents Cancel As Button
  Public WithEvents PrmFrm As GroupBox
  Public WithEvents DepDef As TextBox
  Public WithEvents SurLab As Label
  Public WithEvents VerLbl As Label
  Public WithEvents ShoHlp As Button
  Friend WithEvents FrmLyo As TableLayoutPanel
  Friend WithEvents BtnLyo As TableLayoutPanel
  Friend WithEvents PrmLyo As TableLayoutPanel
  Public WithEvents IntLbl As Label
  Public WithEvents DepLst As ComboBox
  Public WithEvents SizLst As ComboBox
  Public WithEvents SizDef As TextBox
  Public WithEvents Label1 As Label
  Friend WithEvents SurLst As ListBox
  Public WithEvents Label2 As Label
  Public WithEvents ObjFrm As GroupBox
  Friend WithEvents ObjLyo As TableLayoutPanel
  Friend WithEvents TooTip As ToolTip
  Public WithEvents Label3 As Label
  Friend WithEvents NetLst As ComboBox
  Friend WithEvents DelSrc As CheckBox
  Public WithEvents Label4 As Label
  Friend WithEvents StyLst As ComboBox
  Public WithEvents DepUni As Label
  Public WithEvents SizUni As Label
End Class
