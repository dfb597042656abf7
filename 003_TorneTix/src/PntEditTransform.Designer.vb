<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PntEditTransform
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PntEditTransform))
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TrnPrc = New System.Windows.Forms.Button()
        Me.ImgLst = New System.Windows.Forms.ImageList(Me.components)
        Me.TrnOpt = New System.Windows.Forms.RadioButton()
        Me.GrpLst = New System.Windows.Forms.ComboBox()
        Me.GrpLab = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.TrnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TrnRef = New System.Windows.Forms.TextBox()
        Me.TrnRpk = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TrnTar = New System.Windows.Forms.TextBox()
        Me.TrnTap = New System.Windows.Forms.Button()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.SclOpt = New System.Windows.Forms.RadioButton()
        Me.SclLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.SclPnt = New System.Windows.Forms.TextBox()
        Me.SclPik = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.SclFac = New System.Windows.Forms.TextBox()
        Me.SclPrc = New System.Windows.Forms.Button()
        Me.GrpTmp = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.FacLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.FacOlz = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.FacVer = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.FacHor = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.FacElv = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.FacScl = New System.Windows.Forms.Label()
        Me.FacRot = New System.Windows.Forms.Label()
        Me.AdjElv = New System.Windows.Forms.CheckBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.FacOln = New System.Windows.Forms.Label()
        Me.FacOle = New System.Windows.Forms.Label()
        Me.FacNen = New System.Windows.Forms.Label()
        Me.FacNee = New System.Windows.Forms.Label()
        Me.FacNez = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.RotOpt = New System.Windows.Forms.RadioButton()
        Me.RotLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.RotNum = New System.Windows.Forms.TextBox()
        Me.RotPik = New System.Windows.Forms.Button()
        Me.RotAng = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.RefNum = New System.Windows.Forms.TextBox()
        Me.TarNum = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.RefPik = New System.Windows.Forms.Button()
        Me.TarPik = New System.Windows.Forms.Button()
        Me.RefAng = New System.Windows.Forms.TextBox()
        Me.TarAng = New System.Windows.Forms.TextBox()
        Me.RotPrc = New System.Windows.Forms.Button()
        Me.MatOpt = New System.Windows.Forms.RadioButton()
        Me.MatLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SrcPri = New System.Windows.Forms.TextBox()
        Me.SprPik = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TarPri = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TprPik = New System.Windows.Forms.Button()
        Me.SrcSec = New System.Windows.Forms.TextBox()
        Me.SsePik = New System.Windows.Forms.Button()
        Me.TsePik = New System.Windows.Forms.Button()
        Me.TarSec = New System.Windows.Forms.TextBox()
        Me.MatPrc = New System.Windows.Forms.Button()
        Me.ResFrm = New System.Windows.Forms.GroupBox()
        Me.ResLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ResTbr = New System.Windows.Forms.ToolStrip()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.TbrBro = New System.Windows.Forms.ToolStripButton()
        Me.SepThr = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrMtx = New System.Windows.Forms.ToolStripButton()
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.ResGrd = New System.Windows.Forms.DataGridView()
        Me.PntNum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OldNor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OldEas = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OldElv = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NewNor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NewEas = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NewElv = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MovDir = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MovHor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MovVer = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.TrnLyo.SuspendLayout()
        Me.SclLyo.SuspendLayout()
        Me.FacLyo.SuspendLayout()
        Me.RotLyo.SuspendLayout()
        Me.MatLyo.SuspendLayout()
        Me.ResFrm.SuspendLayout()
        Me.ResLyo.SuspendLayout()
        Me.ResTbr.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Accept
        '
        Me.Accept.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.AutoSize = True
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(67, 24)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.AutoSize = True
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(76, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(67, 24)
        Me.Cancel.Text = "Cancel"
        '
        'PrmFrm
        '
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Size = New System.Drawing.Size(640, 269)
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.ColumnCount = 6
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.Controls.Add(Me.TrnPrc, 2, 4)
        Me.PrmLyo.Controls.Add(Me.TrnOpt, 0, 4)
        Me.PrmLyo.Controls.Add(Me.GrpLst, 1, 0)
        Me.PrmLyo.Controls.Add(Me.GrpLab, 0, 0)
        Me.PrmLyo.Controls.Add(Me.Label32, 1, 1)
        Me.PrmLyo.Controls.Add(Me.Label33, 1, 3)
        Me.PrmLyo.Controls.Add(Me.TrnLyo, 1, 4)
        Me.PrmLyo.Controls.Add(Me.Label31, 1, 5)
        Me.PrmLyo.Controls.Add(Me.SclOpt, 3, 4)
        Me.PrmLyo.Controls.Add(Me.SclLyo, 4, 4)
        Me.PrmLyo.Controls.Add(Me.SclPrc, 5, 4)
        Me.PrmLyo.Controls.Add(Me.GrpTmp, 5, 0)
        Me.PrmLyo.Controls.Add(Me.Label9, 4, 1)
        Me.PrmLyo.Controls.Add(Me.Label11, 4, 3)
        Me.PrmLyo.Controls.Add(Me.Label15, 0, 6)
        Me.PrmLyo.Controls.Add(Me.FacLyo, 1, 6)
        Me.PrmLyo.Controls.Add(Me.RotOpt, 3, 2)
        Me.PrmLyo.Controls.Add(Me.RotLyo, 4, 2)
        Me.PrmLyo.Controls.Add(Me.RotPrc, 5, 2)
        Me.PrmLyo.Controls.Add(Me.MatOpt, 0, 2)
        Me.PrmLyo.Controls.Add(Me.MatLyo, 1, 2)
        Me.PrmLyo.Controls.Add(Me.MatPrc, 2, 2)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 7
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.PrmLyo.Size = New System.Drawing.Size(634, 250)
        '
        'TrnPrc
        '
        Me.TrnPrc.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.TrnPrc.AutoSize = True
        Me.TrnPrc.ImageKey = "PrcCog"
        Me.TrnPrc.ImageList = Me.ImgLst
        Me.TrnPrc.Location = New System.Drawing.Point(299, 126)
        Me.TrnPrc.Name = "TrnPrc"
        Me.TrnPrc.Size = New System.Drawing.Size(22, 22)
        '
        'ImgLst
        '
        Me.ImgLst.ImageStream = CType(resources.GetObject("ImgLst.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgLst.TransparentColor = System.Drawing.Color.White
        Me.ImgLst.Images.SetKeyName(0, "PrcCog")
        '
        'TrnOpt
        '
        Me.TrnOpt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TrnOpt.AutoSize = True
        Me.TrnOpt.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.TrnOpt.Location = New System.Drawing.Point(4, 126)
        Me.TrnOpt.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
        Me.TrnOpt.Name = "TrnOpt"
        Me.TrnOpt.Size = New System.Drawing.Size(69, 17)
        Me.TrnOpt.Text = "Translate"
        Me.TrnOpt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GrpLst
        '
        Me.GrpLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrmLyo.SetColumnSpan(Me.GrpLst, 4)
        Me.GrpLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GrpLst.FormattingEnabled = True
        Me.GrpLst.Location = New System.Drawing.Point(77, 3)
        Me.GrpLst.Name = "GrpLst"
        Me.GrpLst.Size = New System.Drawing.Size(525, 21)
        Me.GrpLst.Sorted = True
        '
        'GrpLab
        '
        Me.GrpLab.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.GrpLab.AutoSize = True
        Me.GrpLab.Location = New System.Drawing.Point(5, 7)
        Me.GrpLab.Name = "GrpLab"
        Me.GrpLab.Size = New System.Drawing.Size(66, 13)
        Me.GrpLab.Text = "Point Group:"
        Me.GrpLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label32
        '
        Me.Label32.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label32.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label32.Location = New System.Drawing.Point(77, 28)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(216, 4)
        '
        'Label33
        '
        Me.Label33.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label33.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label33.Location = New System.Drawing.Point(77, 119)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(216, 4)
        '
        'TrnLyo
        '
        Me.TrnLyo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TrnLyo.AutoSize = True
        Me.TrnLyo.ColumnCount = 3
        Me.TrnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TrnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TrnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TrnLyo.Controls.Add(Me.Label20, 0, 0)
        Me.TrnLyo.Controls.Add(Me.TrnRef, 1, 0)
        Me.TrnLyo.Controls.Add(Me.TrnRpk, 2, 0)
        Me.TrnLyo.Controls.Add(Me.Label21, 0, 1)
        Me.TrnLyo.Controls.Add(Me.TrnTar, 1, 1)
        Me.TrnLyo.Controls.Add(Me.TrnTap, 2, 1)
        Me.TrnLyo.Location = New System.Drawing.Point(77, 126)
        Me.TrnLyo.Name = "TrnLyo"
        Me.TrnLyo.RowCount = 2
        Me.TrnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TrnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TrnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TrnLyo.Size = New System.Drawing.Size(216, 46)
        '
        'Label20
        '
        Me.Label20.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(1, 5)
        Me.Label20.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(60, 13)
        Me.Label20.Text = "Reference:"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TrnRef
        '
        Me.TrnRef.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TrnRef.Location = New System.Drawing.Point(64, 1)
        Me.TrnRef.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.TrnRef.Name = "TrnRef"
        Me.TrnRef.Size = New System.Drawing.Size(122, 20)
        Me.TrnRef.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TrnRpk
        '
        Me.TrnRpk.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrnRpk.Location = New System.Drawing.Point(192, 1)
        Me.TrnRpk.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.TrnRpk.Name = "TrnRpk"
        Me.TrnRpk.Size = New System.Drawing.Size(21, 21)
        Me.TrnRpk.Text = "<"
        '
        'Label21
        '
        Me.Label21.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(20, 28)
        Me.Label21.Margin = New System.Windows.Forms.Padding(0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(41, 13)
        Me.Label21.Text = "Target:"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TrnTar
        '
        Me.TrnTar.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TrnTar.Location = New System.Drawing.Point(64, 24)
        Me.TrnTar.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.TrnTar.Name = "TrnTar"
        Me.TrnTar.Size = New System.Drawing.Size(122, 20)
        Me.TrnTar.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TrnTap
        '
        Me.TrnTap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrnTap.Location = New System.Drawing.Point(192, 24)
        Me.TrnTap.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.TrnTap.Name = "TrnTap"
        Me.TrnTap.Size = New System.Drawing.Size(21, 21)
        Me.TrnTap.Text = "<"
        '
        'Label31
        '
        Me.Label31.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label31.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrmLyo.SetColumnSpan(Me.Label31, 4)
        Me.Label31.Location = New System.Drawing.Point(77, 175)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(525, 4)
        '
        'SclOpt
        '
        Me.SclOpt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SclOpt.AutoSize = True
        Me.SclOpt.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.SclOpt.Location = New System.Drawing.Point(330, 126)
        Me.SclOpt.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
        Me.SclOpt.Name = "SclOpt"
        Me.SclOpt.Size = New System.Drawing.Size(52, 17)
        Me.SclOpt.Text = "Scale"
        Me.SclOpt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SclLyo
        '
        Me.SclLyo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SclLyo.AutoSize = True
        Me.SclLyo.ColumnCount = 3
        Me.SclLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SclLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SclLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SclLyo.Controls.Add(Me.Label12, 0, 0)
        Me.SclLyo.Controls.Add(Me.SclPnt, 1, 0)
        Me.SclLyo.Controls.Add(Me.SclPik, 2, 0)
        Me.SclLyo.Controls.Add(Me.Label13, 0, 1)
        Me.SclLyo.Controls.Add(Me.SclFac, 1, 1)
        Me.SclLyo.Location = New System.Drawing.Point(386, 126)
        Me.SclLyo.Name = "SclLyo"
        Me.SclLyo.RowCount = 2
        Me.SclLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SclLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SclLyo.Size = New System.Drawing.Size(216, 46)
        '
        'Label12
        '
        Me.Label12.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 5)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(34, 13)
        Me.Label12.Text = "Base:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SclPnt
        '
        Me.SclPnt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SclPnt.Location = New System.Drawing.Point(46, 1)
        Me.SclPnt.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.SclPnt.Name = "SclPnt"
        Me.SclPnt.Size = New System.Drawing.Size(140, 20)
        Me.SclPnt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SclPik
        '
        Me.SclPik.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SclPik.Location = New System.Drawing.Point(192, 1)
        Me.SclPik.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.SclPik.Name = "SclPik"
        Me.SclPik.Size = New System.Drawing.Size(21, 21)
        Me.SclPik.Text = "<"
        '
        'Label13
        '
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(3, 28)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(37, 13)
        Me.Label13.Text = "Scale:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SclFac
        '
        Me.SclFac.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SclFac.Location = New System.Drawing.Point(46, 24)
        Me.SclFac.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.SclFac.Name = "SclFac"
        Me.SclFac.Size = New System.Drawing.Size(140, 20)
        Me.SclFac.Text = "1.00"
        Me.SclFac.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SclPrc
        '
        Me.SclPrc.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.SclPrc.AutoSize = True
        Me.SclPrc.ImageKey = "PrcCog"
        Me.SclPrc.ImageList = Me.ImgLst
        Me.SclPrc.Location = New System.Drawing.Point(608, 126)
        Me.SclPrc.Name = "SclPrc"
        Me.SclPrc.Size = New System.Drawing.Size(22, 22)
        '
        'GrpTmp
        '
        Me.GrpTmp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.GrpTmp.Location = New System.Drawing.Point(608, 3)
        Me.GrpTmp.Name = "GrpTmp"
        Me.GrpTmp.Size = New System.Drawing.Size(22, 22)
        Me.GrpTmp.Text = "<"
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Location = New System.Drawing.Point(386, 28)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(216, 4)
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Location = New System.Drawing.Point(386, 119)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(216, 4)
        '
        'Label15
        '
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(29, 184)
        Me.Label15.Margin = New System.Windows.Forms.Padding(1, 5, 0, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(45, 13)
        Me.Label15.Text = "Factors:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FacLyo
        '
        Me.FacLyo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FacLyo.AutoSize = True
        Me.FacLyo.ColumnCount = 8
        Me.PrmLyo.SetColumnSpan(Me.FacLyo, 4)
        Me.FacLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FacLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.FacLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FacLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.FacLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FacLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.FacLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FacLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.FacLyo.Controls.Add(Me.Label48, 0, 2)
        Me.FacLyo.Controls.Add(Me.FacOlz, 0, 2)
        Me.FacLyo.Controls.Add(Me.Label42, 0, 2)
        Me.FacLyo.Controls.Add(Me.FacVer, 5, 0)
        Me.FacLyo.Controls.Add(Me.Label36, 4, 0)
        Me.FacLyo.Controls.Add(Me.Label37, 4, 1)
        Me.FacLyo.Controls.Add(Me.FacHor, 5, 1)
        Me.FacLyo.Controls.Add(Me.Label40, 4, 2)
        Me.FacLyo.Controls.Add(Me.FacElv, 5, 2)
        Me.FacLyo.Controls.Add(Me.Label41, 6, 0)
        Me.FacLyo.Controls.Add(Me.Label38, 6, 1)
        Me.FacLyo.Controls.Add(Me.FacScl, 7, 0)
        Me.FacLyo.Controls.Add(Me.FacRot, 7, 1)
        Me.FacLyo.Controls.Add(Me.AdjElv, 7, 2)
        Me.FacLyo.Controls.Add(Me.Label35, 0, 0)
        Me.FacLyo.Controls.Add(Me.Label39, 0, 1)
        Me.FacLyo.Controls.Add(Me.FacOln, 1, 0)
        Me.FacLyo.Controls.Add(Me.FacOle, 1, 1)
        Me.FacLyo.Controls.Add(Me.FacNen, 3, 0)
        Me.FacLyo.Controls.Add(Me.FacNee, 3, 1)
        Me.FacLyo.Controls.Add(Me.FacNez, 3, 2)
        Me.FacLyo.Controls.Add(Me.Label46, 2, 0)
        Me.FacLyo.Controls.Add(Me.Label47, 2, 1)
        Me.FacLyo.Location = New System.Drawing.Point(77, 182)
        Me.FacLyo.Name = "FacLyo"
        Me.FacLyo.RowCount = 3
        Me.FacLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FacLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FacLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FacLyo.Size = New System.Drawing.Size(525, 65)
        '
        'Label48
        '
        Me.Label48.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(4, 47)
        Me.Label48.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(36, 13)
        Me.Label48.Text = "Old Z:"
        Me.Label48.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FacOlz
        '
        Me.FacOlz.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FacOlz.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FacOlz.Location = New System.Drawing.Point(43, 44)
        Me.FacOlz.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.FacOlz.Name = "FacOlz"
        Me.FacOlz.Size = New System.Drawing.Size(80, 19)
        Me.FacOlz.Text = " "
        Me.FacOlz.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label42
        '
        Me.Label42.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(130, 47)
        Me.Label42.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(42, 13)
        Me.Label42.Text = "New Z:"
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FacVer
        '
        Me.FacVer.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FacVer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FacVer.Location = New System.Drawing.Point(310, 1)
        Me.FacVer.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.FacVer.Name = "FacVer"
        Me.FacVer.Size = New System.Drawing.Size(80, 19)
        Me.FacVer.Text = " "
        Me.FacVer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label36
        '
        Me.Label36.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(261, 4)
        Me.Label36.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(46, 13)
        Me.Label36.Text = "Delta N:"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label37
        '
        Me.Label37.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(262, 25)
        Me.Label37.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(45, 13)
        Me.Label37.Text = "Delta E:"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FacHor
        '
        Me.FacHor.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FacHor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FacHor.Location = New System.Drawing.Point(310, 22)
        Me.FacHor.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.FacHor.Name = "FacHor"
        Me.FacHor.Size = New System.Drawing.Size(80, 19)
        Me.FacHor.Text = " "
        Me.FacHor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label40
        '
        Me.Label40.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(262, 47)
        Me.Label40.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(45, 13)
        Me.Label40.Text = "Delta Z:"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FacElv
        '
        Me.FacElv.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FacElv.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FacElv.Location = New System.Drawing.Point(310, 44)
        Me.FacElv.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.FacElv.Name = "FacElv"
        Me.FacElv.Size = New System.Drawing.Size(80, 19)
        Me.FacElv.Text = " "
        Me.FacElv.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label41
        '
        Me.Label41.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(401, 4)
        Me.Label41.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(37, 13)
        Me.Label41.Text = "Scale:"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label38
        '
        Me.Label38.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(396, 25)
        Me.Label38.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(42, 13)
        Me.Label38.Text = "Rotate:"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FacScl
        '
        Me.FacScl.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FacScl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FacScl.Location = New System.Drawing.Point(441, 1)
        Me.FacScl.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.FacScl.Name = "FacScl"
        Me.FacScl.Size = New System.Drawing.Size(81, 19)
        Me.FacScl.Text = " "
        Me.FacScl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FacRot
        '
        Me.FacRot.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FacRot.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FacRot.Location = New System.Drawing.Point(441, 22)
        Me.FacRot.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.FacRot.Name = "FacRot"
        Me.FacRot.Size = New System.Drawing.Size(81, 19)
        Me.FacRot.Text = " "
        Me.FacRot.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AdjElv
        '
        Me.AdjElv.AutoSize = True
        Me.AdjElv.Location = New System.Drawing.Point(441, 45)
        Me.AdjElv.Name = "AdjElv"
        Me.AdjElv.Size = New System.Drawing.Size(75, 17)
        Me.AdjElv.Text = "Elevations"
        '
        'Label35
        '
        Me.Label35.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(3, 4)
        Me.Label35.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(37, 13)
        Me.Label35.Text = "Old N:"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label39
        '
        Me.Label39.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(4, 25)
        Me.Label39.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(36, 13)
        Me.Label39.Text = "Old E:"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FacOln
        '
        Me.FacOln.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FacOln.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FacOln.Location = New System.Drawing.Point(43, 1)
        Me.FacOln.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.FacOln.Name = "FacOln"
        Me.FacOln.Size = New System.Drawing.Size(80, 19)
        Me.FacOln.Text = " "
        Me.FacOln.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FacOle
        '
        Me.FacOle.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FacOle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FacOle.Location = New System.Drawing.Point(43, 22)
        Me.FacOle.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.FacOle.Name = "FacOle"
        Me.FacOle.Size = New System.Drawing.Size(80, 19)
        Me.FacOle.Text = " "
        Me.FacOle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FacNen
        '
        Me.FacNen.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FacNen.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FacNen.Location = New System.Drawing.Point(175, 1)
        Me.FacNen.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.FacNen.Name = "FacNen"
        Me.FacNen.Size = New System.Drawing.Size(80, 19)
        Me.FacNen.Text = " "
        Me.FacNen.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FacNee
        '
        Me.FacNee.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FacNee.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FacNee.Location = New System.Drawing.Point(175, 22)
        Me.FacNee.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.FacNee.Name = "FacNee"
        Me.FacNee.Size = New System.Drawing.Size(80, 19)
        Me.FacNee.Text = " "
        Me.FacNee.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FacNez
        '
        Me.FacNez.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FacNez.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FacNez.Location = New System.Drawing.Point(175, 44)
        Me.FacNez.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.FacNez.Name = "FacNez"
        Me.FacNez.Size = New System.Drawing.Size(80, 19)
        Me.FacNez.Text = " "
        Me.FacNez.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label46
        '
        Me.Label46.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(129, 4)
        Me.Label46.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(43, 13)
        Me.Label46.Text = "New N:"
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label47
        '
        Me.Label47.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(130, 25)
        Me.Label47.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(42, 13)
        Me.Label47.Text = "New E:"
        Me.Label47.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RotOpt
        '
        Me.RotOpt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RotOpt.AutoSize = True
        Me.RotOpt.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RotOpt.Location = New System.Drawing.Point(325, 35)
        Me.RotOpt.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
        Me.RotOpt.Name = "RotOpt"
        Me.RotOpt.Size = New System.Drawing.Size(57, 17)
        Me.RotOpt.Text = "Rotate"
        Me.RotOpt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RotLyo
        '
        Me.RotLyo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RotLyo.AutoSize = True
        Me.RotLyo.ColumnCount = 4
        Me.RotLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.RotLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.RotLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.RotLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.RotLyo.Controls.Add(Me.Label2, 0, 1)
        Me.RotLyo.Controls.Add(Me.RotNum, 1, 1)
        Me.RotLyo.Controls.Add(Me.RotPik, 2, 1)
        Me.RotLyo.Controls.Add(Me.RotAng, 3, 1)
        Me.RotLyo.Controls.Add(Me.Label3, 0, 2)
        Me.RotLyo.Controls.Add(Me.Label5, 0, 3)
        Me.RotLyo.Controls.Add(Me.RefNum, 1, 2)
        Me.RotLyo.Controls.Add(Me.TarNum, 1, 3)
        Me.RotLyo.Controls.Add(Me.Label7, 1, 0)
        Me.RotLyo.Controls.Add(Me.Label8, 3, 0)
        Me.RotLyo.Controls.Add(Me.RefPik, 2, 2)
        Me.RotLyo.Controls.Add(Me.TarPik, 2, 3)
        Me.RotLyo.Controls.Add(Me.RefAng, 3, 2)
        Me.RotLyo.Controls.Add(Me.TarAng, 3, 3)
        Me.RotLyo.Location = New System.Drawing.Point(386, 35)
        Me.RotLyo.Name = "RotLyo"
        Me.RotLyo.RowCount = 4
        Me.RotLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RotLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RotLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RotLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.RotLyo.Size = New System.Drawing.Size(216, 81)
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 18)
        Me.Label2.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.Text = "Rotation:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RotNum
        '
        Me.RotNum.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RotNum.Location = New System.Drawing.Point(64, 14)
        Me.RotNum.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.RotNum.Name = "RotNum"
        Me.RotNum.Size = New System.Drawing.Size(45, 20)
        Me.RotNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RotPik
        '
        Me.RotPik.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RotPik.Location = New System.Drawing.Point(115, 14)
        Me.RotPik.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.RotPik.Name = "RotPik"
        Me.RotPik.Size = New System.Drawing.Size(21, 21)
        Me.RotPik.Text = "<"
        '
        'RotAng
        '
        Me.RotAng.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RotAng.Location = New System.Drawing.Point(142, 14)
        Me.RotAng.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.RotAng.Name = "RotAng"
        Me.RotAng.Size = New System.Drawing.Size(71, 20)
        Me.RotAng.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(1, 40)
        Me.Label3.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 13)
        Me.Label3.Text = "Reference:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(20, 63)
        Me.Label5.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 13)
        Me.Label5.Text = "Target:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RefNum
        '
        Me.RefNum.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RefNum.Location = New System.Drawing.Point(64, 37)
        Me.RefNum.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.RefNum.Name = "RefNum"
        Me.RefNum.Size = New System.Drawing.Size(45, 20)
        Me.RefNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TarNum
        '
        Me.TarNum.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarNum.Location = New System.Drawing.Point(64, 59)
        Me.TarNum.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.TarNum.Name = "TarNum"
        Me.TarNum.Size = New System.Drawing.Size(45, 20)
        Me.TarNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label7.Location = New System.Drawing.Point(61, 0)
        Me.Label7.Margin = New System.Windows.Forms.Padding(0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(51, 13)
        Me.Label7.Text = "Point"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label8.Location = New System.Drawing.Point(139, 0)
        Me.Label8.Margin = New System.Windows.Forms.Padding(0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(77, 13)
        Me.Label8.Text = "Angle"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RefPik
        '
        Me.RefPik.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RefPik.Location = New System.Drawing.Point(115, 37)
        Me.RefPik.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.RefPik.Name = "RefPik"
        Me.RefPik.Size = New System.Drawing.Size(21, 20)
        Me.RefPik.Text = "<"
        '
        'TarPik
        '
        Me.TarPik.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TarPik.Location = New System.Drawing.Point(115, 59)
        Me.TarPik.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.TarPik.Name = "TarPik"
        Me.TarPik.Size = New System.Drawing.Size(21, 21)
        Me.TarPik.Text = "<"
        '
        'RefAng
        '
        Me.RefAng.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RefAng.Location = New System.Drawing.Point(142, 37)
        Me.RefAng.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.RefAng.Name = "RefAng"
        Me.RefAng.Size = New System.Drawing.Size(71, 20)
        Me.RefAng.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TarAng
        '
        Me.TarAng.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarAng.Location = New System.Drawing.Point(142, 59)
        Me.TarAng.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.TarAng.Name = "TarAng"
        Me.TarAng.Size = New System.Drawing.Size(71, 20)
        Me.TarAng.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'RotPrc
        '
        Me.RotPrc.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.RotPrc.AutoSize = True
        Me.RotPrc.ImageKey = "PrcCog"
        Me.RotPrc.ImageList = Me.ImgLst
        Me.RotPrc.Location = New System.Drawing.Point(608, 35)
        Me.RotPrc.Name = "RotPrc"
        Me.RotPrc.Size = New System.Drawing.Size(22, 22)
        '
        'MatOpt
        '
        Me.MatOpt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MatOpt.AutoSize = True
        Me.MatOpt.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.MatOpt.Location = New System.Drawing.Point(1, 35)
        Me.MatOpt.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
        Me.MatOpt.Name = "MatOpt"
        Me.MatOpt.Size = New System.Drawing.Size(72, 17)
        Me.MatOpt.Text = "Transform"
        Me.MatOpt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MatLyo
        '
        Me.MatLyo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MatLyo.AutoSize = True
        Me.MatLyo.ColumnCount = 5
        Me.MatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.MatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.MatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.MatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.MatLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.MatLyo.Controls.Add(Me.Label1, 0, 1)
        Me.MatLyo.Controls.Add(Me.SrcPri, 1, 1)
        Me.MatLyo.Controls.Add(Me.SprPik, 2, 1)
        Me.MatLyo.Controls.Add(Me.Label4, 0, 2)
        Me.MatLyo.Controls.Add(Me.TarPri, 1, 2)
        Me.MatLyo.Controls.Add(Me.Label6, 1, 0)
        Me.MatLyo.Controls.Add(Me.Label10, 3, 0)
        Me.MatLyo.Controls.Add(Me.TprPik, 2, 2)
        Me.MatLyo.Controls.Add(Me.SrcSec, 3, 1)
        Me.MatLyo.Controls.Add(Me.SsePik, 4, 1)
        Me.MatLyo.Controls.Add(Me.TsePik, 4, 2)
        Me.MatLyo.Controls.Add(Me.TarSec, 3, 2)
        Me.MatLyo.Location = New System.Drawing.Point(77, 35)
        Me.MatLyo.Name = "MatLyo"
        Me.MatLyo.RowCount = 4
        Me.MatLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MatLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MatLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MatLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MatLyo.Size = New System.Drawing.Size(216, 81)
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(1, 18)
        Me.Label1.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.Text = "Source:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SrcPri
        '
        Me.SrcPri.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SrcPri.Location = New System.Drawing.Point(48, 14)
        Me.SrcPri.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.SrcPri.Name = "SrcPri"
        Me.SrcPri.Size = New System.Drawing.Size(52, 20)
        Me.SrcPri.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SprPik
        '
        Me.SprPik.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SprPik.Location = New System.Drawing.Point(106, 14)
        Me.SprPik.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.SprPik.Name = "SprPik"
        Me.SprPik.Size = New System.Drawing.Size(21, 21)
        Me.SprPik.Text = "<"
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 41)
        Me.Label4.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 13)
        Me.Label4.Text = "Target:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TarPri
        '
        Me.TarPri.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarPri.Location = New System.Drawing.Point(48, 37)
        Me.TarPri.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.TarPri.Name = "TarPri"
        Me.TarPri.Size = New System.Drawing.Size(52, 20)
        Me.TarPri.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label6.Location = New System.Drawing.Point(45, 0)
        Me.Label6.Margin = New System.Windows.Forms.Padding(0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(58, 13)
        Me.Label6.Text = "Primary"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label10.Location = New System.Drawing.Point(130, 0)
        Me.Label10.Margin = New System.Windows.Forms.Padding(0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(58, 13)
        Me.Label10.Text = "Secondary"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TprPik
        '
        Me.TprPik.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TprPik.Location = New System.Drawing.Point(106, 37)
        Me.TprPik.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.TprPik.Name = "TprPik"
        Me.TprPik.Size = New System.Drawing.Size(21, 21)
        Me.TprPik.Text = "<"
        '
        'SrcSec
        '
        Me.SrcSec.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SrcSec.Location = New System.Drawing.Point(133, 14)
        Me.SrcSec.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.SrcSec.Name = "SrcSec"
        Me.SrcSec.Size = New System.Drawing.Size(52, 20)
        Me.SrcSec.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SsePik
        '
        Me.SsePik.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SsePik.Location = New System.Drawing.Point(191, 14)
        Me.SsePik.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.SsePik.Name = "SsePik"
        Me.SsePik.Size = New System.Drawing.Size(21, 21)
        Me.SsePik.Text = "<"
        '
        'TsePik
        '
        Me.TsePik.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TsePik.Location = New System.Drawing.Point(191, 37)
        Me.TsePik.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.TsePik.Name = "TsePik"
        Me.TsePik.Size = New System.Drawing.Size(21, 21)
        Me.TsePik.Text = "<"
        '
        'TarSec
        '
        Me.TarSec.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TarSec.Location = New System.Drawing.Point(133, 37)
        Me.TarSec.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.TarSec.Name = "TarSec"
        Me.TarSec.Size = New System.Drawing.Size(52, 20)
        Me.TarSec.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MatPrc
        '
        Me.MatPrc.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.MatPrc.AutoSize = True
        Me.MatPrc.ImageKey = "PrcCog"
        Me.MatPrc.ImageList = Me.ImgLst
        Me.MatPrc.Location = New System.Drawing.Point(299, 35)
        Me.MatPrc.Name = "MatPrc"
        Me.MatPrc.Size = New System.Drawing.Size(22, 22)
        '
        'ResFrm
        '
        Me.ResFrm.Controls.Add(Me.ResLyo)
        Me.ResFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResFrm.Location = New System.Drawing.Point(3, 278)
        Me.ResFrm.Name = "ResFrm"
        Me.ResFrm.Padding = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me.ResFrm.Size = New System.Drawing.Size(640, 209)
        Me.ResFrm.Text = "Results"
        '
        'ResLyo
        '
        Me.ResLyo.ColumnCount = 3
        Me.ResLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ResLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 5.0!))
        Me.ResLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ResLyo.Controls.Add(Me.ResTbr, 2, 0)
        Me.ResLyo.Controls.Add(Me.ResGrd, 0, 0)
        Me.ResLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResLyo.Location = New System.Drawing.Point(6, 16)
        Me.ResLyo.Name = "ResLyo"
        Me.ResLyo.RowCount = 1
        Me.ResLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ResLyo.Size = New System.Drawing.Size(628, 187)
        '
        'ResTbr
        '
        Me.ResTbr.Dock = System.Windows.Forms.DockStyle.None
        Me.ResTbr.GripMargin = New System.Windows.Forms.Padding(0)
        Me.ResTbr.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ResTbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrCpy, Me.TbrSav, Me.TbrBro, Me.SepThr, Me.TbrMtx, Me.TbrTbl, Me.SepTwo, Me.TbrExl, Me.TbrWrd})
        Me.ResTbr.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ResTbr.Location = New System.Drawing.Point(605, 0)
        Me.ResTbr.Name = "ResTbr"
        Me.ResTbr.Padding = New System.Windows.Forms.Padding(0)
        Me.ResTbr.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ResTbr.Size = New System.Drawing.Size(23, 175)
        '
        'TbrCpy
        '
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = Global.TorneTix.My.Resources.Resources.COPY_DK
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(22, 20)
        Me.TbrCpy.Tag = "COPY"
        Me.TbrCpy.Text = "Copy"
        '
        'TbrSav
        '
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = Global.TorneTix.My.Resources.Resources.SAVE_DK
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(22, 20)
        Me.TbrSav.Tag = "SAVE"
        Me.TbrSav.Text = "Save List"
        '
        'TbrBro
        '
        Me.TbrBro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrBro.Image = Global.TorneTix.My.Resources.Resources.PRINT_DK
        Me.TbrBro.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrBro.Name = "TbrBro"
        Me.TbrBro.Size = New System.Drawing.Size(22, 20)
        Me.TbrBro.Tag = "PRINT"
        Me.TbrBro.Text = "Display in Browser"
        '
        'SepThr
        '
        Me.SepThr.Name = "SepThr"
        Me.SepThr.Size = New System.Drawing.Size(22, 6)
        '
        'TbrMtx
        '
        Me.TbrMtx.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrMtx.Image = Global.TorneTix.My.Resources.Resources.INSTEXT_DK
        Me.TbrMtx.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrMtx.Name = "TbrMtx"
        Me.TbrMtx.Size = New System.Drawing.Size(22, 20)
        Me.TbrMtx.Tag = "INSTEXT"
        Me.TbrMtx.Text = "Send To Mtext"
        '
        'TbrTbl
        '
        Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrTbl.Image = Global.TorneTix.My.Resources.Resources.CAD_DK
        Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrTbl.Name = "TbrTbl"
        Me.TbrTbl.Size = New System.Drawing.Size(22, 20)
        Me.TbrTbl.Tag = "CAD"
        Me.TbrTbl.Text = "Send to CAD"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        Me.SepTwo.Size = New System.Drawing.Size(22, 6)
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = Global.TorneTix.My.Resources.Resources.EXCEL_DK
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(22, 20)
        Me.TbrExl.Tag = "EXCEL"
        Me.TbrExl.Text = "Send to Excel"
        '
        'TbrWrd
        '
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = Global.TorneTix.My.Resources.Resources.WORD_DK
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(22, 20)
        Me.TbrWrd.Tag = "WORD"
        Me.TbrWrd.Text = "Send to Word"
        '
        'ResGrd
        '
        Me.ResGrd.AllowUserToAddRows = False
        Me.ResGrd.AllowUserToDeleteRows = False
        Me.ResGrd.AllowUserToResizeRows = False
        Me.ResGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.ResGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ResGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.ResGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ResGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PntNum, Me.OldNor, Me.OldEas, Me.OldElv, Me.NewNor, Me.NewEas, Me.NewElv, Me.MovDir, Me.MovHor, Me.MovVer})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ResGrd.DefaultCellStyle = DataGridViewCellStyle6
        Me.ResGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ResGrd.Enabled = False
        Me.ResGrd.Location = New System.Drawing.Point(3, 3)
        Me.ResGrd.MultiSelect = False
        Me.ResGrd.Name = "ResGrd"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ResGrd.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.ResGrd.RowHeadersVisible = False
        Me.ResGrd.RowHeadersWidth = 22
        Me.ResGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.ResGrd.Size = New System.Drawing.Size(594, 181)
        '
        'PntNum
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.PntNum.DefaultCellStyle = DataGridViewCellStyle8
        Me.PntNum.HeaderText = "Point"
        Me.PntNum.Name = "PntNum"
        '
        'OldNor
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle1.Format = "N2"
        DataGridViewCellStyle1.NullValue = Nothing
        Me.OldNor.DefaultCellStyle = DataGridViewCellStyle1
        Me.OldNor.HeaderText = "Old North"
        Me.OldNor.Name = "OldNor"
        '
        'OldEas
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "N2"
        Me.OldEas.DefaultCellStyle = DataGridViewCellStyle2
        Me.OldEas.HeaderText = "Old East"
        Me.OldEas.Name = "OldEas"
        '
        'OldElv
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "N2"
        Me.OldElv.DefaultCellStyle = DataGridViewCellStyle3
        Me.OldElv.HeaderText = "Old Elev"
        Me.OldElv.Name = "OldElv"
        '
        'NewNor
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "N2"
        Me.NewNor.DefaultCellStyle = DataGridViewCellStyle4
        Me.NewNor.HeaderText = "New North"
        Me.NewNor.Name = "NewNor"
        '
        'NewEas
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Format = "N2"
        Me.NewEas.DefaultCellStyle = DataGridViewCellStyle9
        Me.NewEas.HeaderText = "New East"
        Me.NewEas.Name = "NewEas"
        '
        'NewElv
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle10.Format = "N2"
        Me.NewElv.DefaultCellStyle = DataGridViewCellStyle10
        Me.NewElv.HeaderText = "New Elev"
        Me.NewElv.Name = "NewElv"
        '
        'MovDir
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.MovDir.DefaultCellStyle = DataGridViewCellStyle11
        Me.MovDir.HeaderText = "Move Azi"
        Me.MovDir.Name = "MovDir"
        '
        'MovHor
        '
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.Format = "N2"
        Me.MovHor.DefaultCellStyle = DataGridViewCellStyle12
        Me.MovHor.HeaderText = "Move Horz"
        Me.MovHor.Name = "MovHor"
        '
        'MovVer
        '
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle13.Format = "N2"
        Me.MovVer.DefaultCellStyle = DataGridViewCellStyle13
        Me.MovVer.HeaderText = "Move Vert"
        Me.MovVer.Name = "MovVer"
        Me.MovVer.ReadOnly = True
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.AutoSize = True
        Me.ShoHlp.Location = New System.Drawing.Point(149, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(67, 24)
        Me.ShoHlp.Text = "Help ..."
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLyo.AutoSize = True
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(213, 493)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(219, 30)
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.ResFrm, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(646, 526)
        '
        'PntEditTransform
        '
        Me.AcceptButton = Me.Accept
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(652, 529)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(660, 560)
        Me.Name = "PntEditTransform"
        Me.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Point Transform"
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.TrnLyo.ResumeLayout(False)
        Me.TrnLyo.PerformLayout()
        Me.SclLyo.ResumeLayout(False)
        Me.SclLyo.PerformLayout()
        Me.FacLyo.ResumeLayout(False)
        Me.FacLyo.PerformLayout()
        Me.RotLyo.ResumeLayout(False)
        Me.RotLyo.PerformLayout()
        Me.MatLyo.ResumeLayout(False)
        Me.MatLyo.PerformLayout()
        Me.ResFrm.ResumeLayout(False)
        Me.ResLyo.ResumeLayout(False)
        Me.ResLyo.PerformLayout()
        Me.ResTbr.ResumeLayout(False)
        Me.ResTbr.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.BtnLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ImgLst As System.Windows.Forms.ImageList
    Public WithEvents ResFrm As System.Windows.Forms.GroupBox
    Friend WithEvents ResGrd As System.Windows.Forms.DataGridView
    Friend WithEvents ResTbr As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrBro As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrMtx As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ResLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PntNum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OldNor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OldEas As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OldElv As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NewNor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NewEas As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NewElv As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MovDir As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MovHor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MovVer As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents TrnPrc As System.Windows.Forms.Button
    Friend WithEvents TrnOpt As System.Windows.Forms.RadioButton
    Friend WithEvents GrpLst As System.Windows.Forms.ComboBox
    Public WithEvents GrpLab As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents TrnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents TrnRef As System.Windows.Forms.TextBox
    Friend WithEvents TrnRpk As System.Windows.Forms.Button
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TrnTar As System.Windows.Forms.TextBox
    Friend WithEvents TrnTap As System.Windows.Forms.Button
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents SclOpt As System.Windows.Forms.RadioButton
    Friend WithEvents SclLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents SclPnt As System.Windows.Forms.TextBox
    Friend WithEvents SclPik As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents SclFac As System.Windows.Forms.TextBox
    Public WithEvents SclPrc As System.Windows.Forms.Button
    Public WithEvents GrpTmp As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents FacLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents FacOlz As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents FacVer As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents FacHor As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents FacElv As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents FacScl As System.Windows.Forms.Label
    Friend WithEvents FacRot As System.Windows.Forms.Label
    Friend WithEvents AdjElv As System.Windows.Forms.CheckBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents FacOln As System.Windows.Forms.Label
    Friend WithEvents FacOle As System.Windows.Forms.Label
    Friend WithEvents FacNen As System.Windows.Forms.Label
    Friend WithEvents FacNee As System.Windows.Forms.Label
    Friend WithEvents FacNez As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents RotOpt As System.Windows.Forms.RadioButton
    Friend WithEvents RotLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RotNum As System.Windows.Forms.TextBox
    Friend WithEvents RotPik As System.Windows.Forms.Button
    Friend WithEvents RotAng As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents RefNum As System.Windows.Forms.TextBox
    Friend WithEvents TarNum As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents RefPik As System.Windows.Forms.Button
    Friend WithEvents TarPik As System.Windows.Forms.Button
    Friend WithEvents RefAng As System.Windows.Forms.TextBox
    Friend WithEvents TarAng As System.Windows.Forms.TextBox
    Public WithEvents RotPrc As System.Windows.Forms.Button
    Friend WithEvents MatOpt As System.Windows.Forms.RadioButton
    Friend WithEvents MatLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SrcPri As System.Windows.Forms.TextBox
    Friend WithEvents SprPik As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TarPri As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TprPik As System.Windows.Forms.Button
    Friend WithEvents SrcSec As System.Windows.Forms.TextBox
    Friend WithEvents SsePik As System.Windows.Forms.Button
    Friend WithEvents TsePik As System.Windows.Forms.Button
    Friend WithEvents TarSec As System.Windows.Forms.TextBox
    Public WithEvents MatPrc As System.Windows.Forms.Button
End Class
