<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PntConvText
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
    Me.PrcFrm = New System.Windows.Forms.GroupBox
    Me.ProLyo = New System.Windows.Forms.TableLayoutPanel
    Me.TxtNot = New System.Windows.Forms.RadioButton
    Me.TxtBet = New System.Windows.Forms.RadioButton
    Me.TxtDel = New System.Windows.Forms.RadioButton
    Me.PrmFrm = New System.Windows.Forms.GroupBox
    Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel
    Me.LenPik = New System.Windows.Forms.Button
    Me.LinLen = New System.Windows.Forms.TextBox
    Me.TxtLmd = New System.Windows.Forms.Label
    Me.MaxDis = New System.Windows.Forms.TextBox
    Me.TxtLft = New System.Windows.Forms.Label
    Me.DisPik = New System.Windows.Forms.Button
    Me.TxtLng = New System.Windows.Forms.Label
    Me.TxtFlo = New System.Windows.Forms.FlowLayoutPanel
    Me.TxtDes = New System.Windows.Forms.RadioButton
    Me.TxtEl1 = New System.Windows.Forms.RadioButton
    Me.TxtEl2 = New System.Windows.Forms.RadioButton
    Me.TxtNum = New System.Windows.Forms.RadioButton
    Me.TxtNoe = New System.Windows.Forms.RadioButton
    Me.TxtNon = New System.Windows.Forms.RadioButton
    Me.OthFlo = New System.Windows.Forms.FlowLayoutPanel
    Me.OthNon = New System.Windows.Forms.RadioButton
    Me.OthNod = New System.Windows.Forms.RadioButton
    Me.OthLin = New System.Windows.Forms.RadioButton
    Me.OthCen = New System.Windows.Forms.RadioButton
    Me.GeoSel = New System.Windows.Forms.Button
    Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel
    Me.ShoHlp = New System.Windows.Forms.Button
    Me.Cancel = New System.Windows.Forms.Button
    Me.Accept = New System.Windows.Forms.Button
    Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel
    Me.PrcFrm.SuspendLayout()
    Me.ProLyo.SuspendLayout()
    Me.PrmFrm.SuspendLayout()
    Me.PrmLyo.SuspendLayout()
    Me.TxtFlo.SuspendLayout()
    Me.OthFlo.SuspendLayout()
    Me.BtnLyo.SuspendLayout()
    Me.FrmLyo.SuspendLayout()
    Me.SuspendLayout()
    '
    'PrcFrm
    '
    Me.PrcFrm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.PrcFrm.Controls.Add(Me.ProLyo)
    Me.PrcFrm.Location = New System.Drawing.Point(3, 281)
    Me.PrcFrm.Name = "PrcFrm"
    Me.PrcFrm.Size = New System.Drawing.Size(212, 76)
    Me.PrcFrm.Text = "After Processing"
    '
    'ProLyo
    '
    Me.ProLyo.AutoSize = True
    Me.ProLyo.ColumnCount = 1
    Me.ProLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.ProLyo.Controls.Add(Me.TxtNot, 0, 2)
    Me.ProLyo.Controls.Add(Me.TxtBet, 0, 0)
    Me.ProLyo.Controls.Add(Me.TxtDel, 0, 1)
    Me.ProLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ProLyo.Location = New System.Drawing.Point(3, 16)
    Me.ProLyo.Name = "ProLyo"
    Me.ProLyo.RowCount = 3
    Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.ProLyo.Size = New System.Drawing.Size(206, 57)
    '
    'TxtNot
    '
    Me.TxtNot.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.TxtNot.AutoSize = True
    Me.TxtNot.Location = New System.Drawing.Point(3, 39)
    Me.TxtNot.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
    Me.TxtNot.Name = "TxtNot"
    Me.TxtNot.Size = New System.Drawing.Size(79, 17)
    Me.TxtNot.Text = "Do Nothing"
    '
    'TxtBet
    '
    Me.TxtBet.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.TxtBet.AutoSize = True
    Me.TxtBet.Location = New System.Drawing.Point(3, 1)
    Me.TxtBet.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
    Me.TxtBet.Name = "TxtBet"
    Me.TxtBet.Size = New System.Drawing.Size(112, 17)
    Me.TxtBet.Text = "Add Line Between"
    '
    'TxtDel
    '
    Me.TxtDel.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.TxtDel.AutoSize = True
    Me.TxtDel.Checked = True
    Me.TxtDel.Location = New System.Drawing.Point(3, 20)
    Me.TxtDel.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
    Me.TxtDel.Name = "TxtDel"
    Me.TxtDel.Size = New System.Drawing.Size(95, 17)
    Me.TxtDel.Text = "Delete Objects"
    '
    'PrmFrm
    '
    Me.PrmFrm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.PrmFrm.Controls.Add(Me.PrmLyo)
    Me.PrmFrm.Location = New System.Drawing.Point(3, 3)
    Me.PrmFrm.Name = "PrmFrm"
    Me.PrmFrm.Size = New System.Drawing.Size(212, 243)
    Me.PrmFrm.Text = "Parameters"
    '
    'PrmLyo
    '
    Me.PrmLyo.AutoSize = True
    Me.PrmLyo.ColumnCount = 3
    Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
    Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
    Me.PrmLyo.Controls.Add(Me.LenPik, 2, 3)
    Me.PrmLyo.Controls.Add(Me.LinLen, 1, 3)
    Me.PrmLyo.Controls.Add(Me.TxtLmd, 0, 0)
    Me.PrmLyo.Controls.Add(Me.MaxDis, 1, 0)
    Me.PrmLyo.Controls.Add(Me.TxtLft, 0, 1)
    Me.PrmLyo.Controls.Add(Me.DisPik, 2, 0)
    Me.PrmLyo.Controls.Add(Me.TxtLng, 0, 2)
    Me.PrmLyo.Controls.Add(Me.TxtFlo, 1, 1)
    Me.PrmLyo.Controls.Add(Me.OthFlo, 1, 2)
    Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
    Me.PrmLyo.Name = "PrmLyo"
    Me.PrmLyo.RowCount = 4
    Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.PrmLyo.Size = New System.Drawing.Size(206, 224)
    '
    'LenPik
    '
    Me.LenPik.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.LenPik.Location = New System.Drawing.Point(182, 201)
    Me.LenPik.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
    Me.LenPik.Name = "LenPik"
    Me.LenPik.Size = New System.Drawing.Size(21, 21)
    Me.LenPik.Text = "<"
    '
    'LinLen
    '
    Me.LinLen.AcceptsReturn = True
    Me.LinLen.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.LinLen.BackColor = System.Drawing.SystemColors.Window
    Me.LinLen.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.LinLen.Location = New System.Drawing.Point(99, 202)
    Me.LinLen.Margin = New System.Windows.Forms.Padding(18, 2, 3, 2)
    Me.LinLen.MaxLength = 0
    Me.LinLen.Name = "LinLen"
    Me.LinLen.Size = New System.Drawing.Size(77, 20)
    Me.LinLen.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'TxtLmd
    '
    Me.TxtLmd.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.TxtLmd.AutoSize = True
    Me.TxtLmd.Location = New System.Drawing.Point(3, 6)
    Me.TxtLmd.Name = "TxtLmd"
    Me.TxtLmd.Size = New System.Drawing.Size(75, 13)
    Me.TxtLmd.Text = "Max Distance:"
    Me.TxtLmd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'MaxDis
    '
    Me.MaxDis.AcceptsReturn = True
    Me.MaxDis.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.MaxDis.BackColor = System.Drawing.SystemColors.Window
    Me.MaxDis.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.MaxDis.Location = New System.Drawing.Point(84, 2)
    Me.MaxDis.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.MaxDis.MaxLength = 0
    Me.MaxDis.Name = "MaxDis"
    Me.MaxDis.Size = New System.Drawing.Size(92, 20)
    Me.MaxDis.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'TxtLft
    '
    Me.TxtLft.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TxtLft.AutoSize = True
    Me.TxtLft.Location = New System.Drawing.Point(47, 28)
    Me.TxtLft.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
    Me.TxtLft.Name = "TxtLft"
    Me.TxtLft.Size = New System.Drawing.Size(31, 13)
    Me.TxtLft.Text = "Text:"
    Me.TxtLft.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'DisPik
    '
    Me.DisPik.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.DisPik.Location = New System.Drawing.Point(182, 2)
    Me.DisPik.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.DisPik.Name = "DisPik"
    Me.DisPik.Size = New System.Drawing.Size(21, 21)
    Me.DisPik.Text = "<"
    '
    'TxtLng
    '
    Me.TxtLng.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TxtLng.AutoSize = True
    Me.TxtLng.Location = New System.Drawing.Point(42, 133)
    Me.TxtLng.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
    Me.TxtLng.Name = "TxtLng"
    Me.TxtLng.Size = New System.Drawing.Size(36, 13)
    Me.TxtLng.Text = "Other:"
    Me.TxtLng.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'TxtFlo
    '
    Me.TxtFlo.AutoSize = True
    Me.TxtFlo.Controls.Add(Me.TxtDes)
    Me.TxtFlo.Controls.Add(Me.TxtEl1)
    Me.TxtFlo.Controls.Add(Me.TxtEl2)
    Me.TxtFlo.Controls.Add(Me.TxtNum)
    Me.TxtFlo.Controls.Add(Me.TxtNoe)
    Me.TxtFlo.Controls.Add(Me.TxtNon)
    Me.TxtFlo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TxtFlo.Location = New System.Drawing.Point(81, 25)
    Me.TxtFlo.Margin = New System.Windows.Forms.Padding(0)
    Me.TxtFlo.Name = "TxtFlo"
    Me.TxtFlo.Size = New System.Drawing.Size(98, 105)
    '
    'TxtDes
    '
    Me.TxtDes.AutoSize = True
    Me.TxtDes.Location = New System.Drawing.Point(3, 0)
    Me.TxtDes.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
    Me.TxtDes.Name = "TxtDes"
    Me.TxtDes.Size = New System.Drawing.Size(78, 17)
    Me.TxtDes.Text = "Description"
    '
    'TxtEl1
    '
    Me.TxtEl1.AutoSize = True
    Me.TxtEl1.Location = New System.Drawing.Point(3, 17)
    Me.TxtEl1.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
    Me.TxtEl1.Name = "TxtEl1"
    Me.TxtEl1.Size = New System.Drawing.Size(84, 17)
    Me.TxtEl1.Text = "Elevation (1)"
    '
    'TxtEl2
    '
    Me.TxtEl2.AutoSize = True
    Me.TxtEl2.Location = New System.Drawing.Point(3, 34)
    Me.TxtEl2.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
    Me.TxtEl2.Name = "TxtEl2"
    Me.TxtEl2.Size = New System.Drawing.Size(84, 17)
    Me.TxtEl2.Text = "Elevation (2)"
    '
    'TxtNum
    '
    Me.TxtNum.AutoSize = True
    Me.TxtNum.Location = New System.Drawing.Point(3, 51)
    Me.TxtNum.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
    Me.TxtNum.Name = "TxtNum"
    Me.TxtNum.Size = New System.Drawing.Size(62, 17)
    Me.TxtNum.Text = "Number"
    '
    'TxtNoe
    '
    Me.TxtNoe.AutoSize = True
    Me.TxtNoe.Location = New System.Drawing.Point(3, 68)
    Me.TxtNoe.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
    Me.TxtNoe.Name = "TxtNoe"
    Me.TxtNoe.Size = New System.Drawing.Size(73, 17)
    Me.TxtNoe.Text = "Num/Elev"
    '
    'TxtNon
    '
    Me.TxtNon.AutoSize = True
    Me.TxtNon.Location = New System.Drawing.Point(3, 85)
    Me.TxtNon.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
    Me.TxtNon.Name = "TxtNon"
    Me.TxtNon.Size = New System.Drawing.Size(51, 17)
    Me.TxtNon.Text = "None"
    '
    'OthFlo
    '
    Me.OthFlo.AutoSize = True
    Me.OthFlo.Controls.Add(Me.OthNon)
    Me.OthFlo.Controls.Add(Me.OthNod)
    Me.OthFlo.Controls.Add(Me.OthLin)
    Me.OthFlo.Controls.Add(Me.OthCen)
    Me.OthFlo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.OthFlo.Location = New System.Drawing.Point(81, 130)
    Me.OthFlo.Margin = New System.Windows.Forms.Padding(0)
    Me.OthFlo.Name = "OthFlo"
    Me.OthFlo.Size = New System.Drawing.Size(98, 70)
    '
    'OthNon
    '
    Me.OthNon.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.OthNon.AutoSize = True
    Me.OthNon.Location = New System.Drawing.Point(3, 2)
    Me.OthNon.Margin = New System.Windows.Forms.Padding(3, 2, 3, 0)
    Me.OthNon.Name = "OthNon"
    Me.OthNon.Size = New System.Drawing.Size(51, 17)
    Me.OthNon.Text = "None"
    '
    'OthNod
    '
    Me.OthNod.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.OthNod.AutoSize = True
    Me.OthNod.Location = New System.Drawing.Point(3, 19)
    Me.OthNod.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
    Me.OthNod.Name = "OthNod"
    Me.OthNod.Size = New System.Drawing.Size(56, 17)
    Me.OthNod.Text = "Nodes"
    '
    'OthLin
    '
    Me.OthLin.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.OthLin.AutoSize = True
    Me.OthLin.Location = New System.Drawing.Point(3, 36)
    Me.OthLin.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
    Me.OthLin.Name = "OthLin"
    Me.OthLin.Size = New System.Drawing.Size(50, 17)
    Me.OthLin.Text = "Lines"
    '
    'OthCen
    '
    Me.OthCen.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.OthCen.AutoSize = True
    Me.OthCen.Location = New System.Drawing.Point(3, 53)
    Me.OthCen.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
    Me.OthCen.Name = "OthCen"
    Me.OthCen.Size = New System.Drawing.Size(76, 17)
    Me.OthCen.Text = "GeoCenter"
    '
    'GeoSel
    '
    Me.GeoSel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GeoSel.AutoSize = True
    Me.GeoSel.Location = New System.Drawing.Point(3, 252)
    Me.GeoSel.Name = "GeoSel"
    Me.GeoSel.Size = New System.Drawing.Size(212, 23)
    Me.GeoSel.Text = "< Select Geometry"
    '
    'BtnLyo
    '
    Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.BtnLyo.ColumnCount = 3
    Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
    Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
    Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
    Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
    Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
    Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
    Me.BtnLyo.Location = New System.Drawing.Point(10, 363)
    Me.BtnLyo.Name = "BtnLyo"
    Me.BtnLyo.RowCount = 1
    Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.BtnLyo.Size = New System.Drawing.Size(198, 30)
    '
    'ShoHlp
    '
    Me.ShoHlp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ShoHlp.Location = New System.Drawing.Point(135, 3)
    Me.ShoHlp.Name = "ShoHlp"
    Me.ShoHlp.Size = New System.Drawing.Size(60, 24)
    Me.ShoHlp.Text = "Help"
    '
    'Cancel
    '
    Me.Cancel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Cancel.Location = New System.Drawing.Point(69, 3)
    Me.Cancel.Name = "Cancel"
    Me.Cancel.Size = New System.Drawing.Size(60, 24)
    Me.Cancel.Text = "Cancel"
    '
    'Accept
    '
    Me.Accept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Accept.Enabled = False
    Me.Accept.Location = New System.Drawing.Point(3, 3)
    Me.Accept.Name = "Accept"
    Me.Accept.Size = New System.Drawing.Size(60, 24)
    Me.Accept.Text = "OK"
    '
    'FrmLyo
    '
    Me.FrmLyo.AutoSize = True
    Me.FrmLyo.ColumnCount = 1
    Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 3)
    Me.FrmLyo.Controls.Add(Me.PrcFrm, 0, 2)
    Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 0)
    Me.FrmLyo.Controls.Add(Me.GeoSel, 0, 1)
    Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
    Me.FrmLyo.Name = "FrmLyo"
    Me.FrmLyo.RowCount = 5
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FrmLyo.Size = New System.Drawing.Size(218, 336)
    '
    'PntConvText
    '
    Me.AcceptButton = Me.Accept
    Me.AutoSize = True
    Me.CancelButton = Me.Cancel
    Me.ClientSize = New System.Drawing.Size(224, 342)
    Me.Controls.Add(Me.FrmLyo)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "PntConvText"
    Me.Padding = New System.Windows.Forms.Padding(3)
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Point Convert Text"
    Me.PrcFrm.ResumeLayout(False)
    Me.PrcFrm.PerformLayout()
    Me.ProLyo.ResumeLayout(False)
    Me.ProLyo.PerformLayout()
    Me.PrmFrm.ResumeLayout(False)
    Me.PrmFrm.PerformLayout()
    Me.PrmLyo.ResumeLayout(False)
    Me.PrmLyo.PerformLayout()
    Me.TxtFlo.ResumeLayout(False)
    Me.TxtFlo.PerformLayout()
    Me.OthFlo.ResumeLayout(False)
    Me.OthFlo.PerformLayout()
    Me.BtnLyo.ResumeLayout(False)
    Me.FrmLyo.ResumeLayout(False)
    Me.FrmLyo.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Public WithEvents PrcFrm As System.Windows.Forms.GroupBox
  Friend WithEvents ProLyo As System.Windows.Forms.TableLayoutPanel
  Public WithEvents TxtNot As System.Windows.Forms.RadioButton
  Public WithEvents TxtBet As System.Windows.Forms.RadioButton
  Public WithEvents TxtDel As System.Windows.Forms.RadioButton
  Friend WithEvents Accept As System.Windows.Forms.Button
  Public WithEvents PrmFrm As System.Windows.Forms.GroupBox
  Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
  Public WithEvents LenPik As System.Windows.Forms.Button
  Public WithEvents LinLen As System.Windows.Forms.TextBox
  Public WithEvents TxtLmd As System.Windows.Forms.Label
  Public WithEvents MaxDis As System.Windows.Forms.TextBox
  Public WithEvents TxtLft As System.Windows.Forms.Label
  Public WithEvents DisPik As System.Windows.Forms.Button
  Public WithEvents TxtLng As System.Windows.Forms.Label
  Friend WithEvents TxtFlo As System.Windows.Forms.FlowLayoutPanel
  Public WithEvents TxtDes As System.Windows.Forms.RadioButton
  Public WithEvents TxtNum As System.Windows.Forms.RadioButton
  Public WithEvents TxtEl1 As System.Windows.Forms.RadioButton
  Public WithEvents TxtNoe As System.Windows.Forms.RadioButton
  Friend WithEvents OthFlo As System.Windows.Forms.FlowLayoutPanel
  Public WithEvents OthNon As System.Windows.Forms.RadioButton
  Public WithEvents OthNod As System.Windows.Forms.RadioButton
  Public WithEvents OthLin As System.Windows.Forms.RadioButton
  Public WithEvents GeoSel As System.Windows.Forms.Button
  Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents ShoHlp As System.Windows.Forms.Button
  Friend WithEvents Cancel As System.Windows.Forms.Button
  Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
  Public WithEvents TxtEl2 As System.Windows.Forms.RadioButton
  Public WithEvents TxtNon As System.Windows.Forms.RadioButton
  Public WithEvents OthCen As System.Windows.Forms.RadioButton
End Class
