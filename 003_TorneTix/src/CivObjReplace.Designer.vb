<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CivObjReplace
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.RepStr = New System.Windows.Forms.TextBox()
        Me.FndLbl = New System.Windows.Forms.Label()
        Me.RepLbl = New System.Windows.Forms.Label()
        Me.FndStr = New System.Windows.Forms.TextBox()
        Me.ObjFrm = New System.Windows.Forms.GroupBox()
        Me.ObjLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrcAli = New System.Windows.Forms.CheckBox()
        Me.PrcSur = New System.Windows.Forms.CheckBox()
        Me.PrcSit = New System.Windows.Forms.CheckBox()
        Me.PrcAss = New System.Windows.Forms.CheckBox()
        Me.PrcInt = New System.Windows.Forms.CheckBox()
        Me.PrcCor = New System.Windows.Forms.CheckBox()
        Me.PrcSub = New System.Windows.Forms.CheckBox()
        Me.PrcSuc = New System.Windows.Forms.CheckBox()
        Me.OptFrm = New System.Windows.Forms.GroupBox()
        Me.OptLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.IncDes = New System.Windows.Forms.CheckBox()
        Me.IncNam = New System.Windows.Forms.CheckBox()
        Me.PrcGrd = New System.Windows.Forms.DataGridView()
        Me.ColObj = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColTyp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColOld = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColNew = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.PrcChg = New System.Windows.Forms.Button()
        Me.PrcPip = New System.Windows.Forms.CheckBox()
        Me.FrmLyo.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.ObjFrm.SuspendLayout()
        Me.ObjLyo.SuspendLayout()
        Me.OptFrm.SuspendLayout()
        Me.OptLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.ObjFrm, 0, 1)
        Me.FrmLyo.Controls.Add(Me.OptFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.PrcGrd, 1, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 1, 3)
        Me.FrmLyo.Controls.Add(Me.PrcChg, 0, 3)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 5
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(771, 521)
        '
        'PrmFrm
        '
        Me.PrmFrm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrmFrm.AutoSize = True
        Me.PrmFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Size = New System.Drawing.Size(115, 97)
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmLyo.ColumnCount = 1
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.Controls.Add(Me.RepStr, 0, 3)
        Me.PrmLyo.Controls.Add(Me.FndLbl, 0, 0)
        Me.PrmLyo.Controls.Add(Me.RepLbl, 0, 2)
        Me.PrmLyo.Controls.Add(Me.FndStr, 0, 1)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 4
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.Size = New System.Drawing.Size(109, 78)
        '
        'RepStr
        '
        Me.RepStr.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RepStr.Location = New System.Drawing.Point(3, 55)
        Me.RepStr.Name = "RepStr"
        Me.RepStr.Size = New System.Drawing.Size(103, 20)
        '
        'FndLbl
        '
        Me.FndLbl.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.FndLbl.AutoSize = True
        Me.FndLbl.Location = New System.Drawing.Point(3, 0)
        Me.FndLbl.Name = "FndLbl"
        Me.FndLbl.Size = New System.Drawing.Size(60, 13)
        Me.FndLbl.Text = "Find String:"
        '
        'RepLbl
        '
        Me.RepLbl.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RepLbl.AutoSize = True
        Me.RepLbl.Location = New System.Drawing.Point(3, 39)
        Me.RepLbl.Name = "RepLbl"
        Me.RepLbl.Size = New System.Drawing.Size(73, 13)
        Me.RepLbl.Text = "Replacement:"
        '
        'FndStr
        '
        Me.FndStr.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FndStr.Location = New System.Drawing.Point(3, 16)
        Me.FndStr.Name = "FndStr"
        Me.FndStr.Size = New System.Drawing.Size(103, 20)
        '
        'ObjFrm
        '
        Me.ObjFrm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ObjFrm.AutoSize = True
        Me.ObjFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ObjFrm.Controls.Add(Me.ObjLyo)
        Me.ObjFrm.Location = New System.Drawing.Point(3, 106)
        Me.ObjFrm.Name = "ObjFrm"
        Me.ObjFrm.Size = New System.Drawing.Size(115, 181)
        Me.ObjFrm.Text = "Objects"
        '
        'ObjLyo
        '
        Me.ObjLyo.AutoSize = True
        Me.ObjLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ObjLyo.ColumnCount = 1
        Me.ObjLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ObjLyo.Controls.Add(Me.PrcAli, 0, 0)
        Me.ObjLyo.Controls.Add(Me.PrcSur, 0, 7)
        Me.ObjLyo.Controls.Add(Me.PrcPip, 0, 4)
        Me.ObjLyo.Controls.Add(Me.PrcSit, 0, 5)
        Me.ObjLyo.Controls.Add(Me.PrcAss, 0, 1)
        Me.ObjLyo.Controls.Add(Me.PrcInt, 0, 3)
        Me.ObjLyo.Controls.Add(Me.PrcCor, 0, 2)
        Me.ObjLyo.Controls.Add(Me.PrcSub, 0, 6)
        Me.ObjLyo.Controls.Add(Me.PrcSuc, 0, 8)
        Me.ObjLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ObjLyo.Location = New System.Drawing.Point(3, 16)
        Me.ObjLyo.Name = "ObjLyo"
        Me.ObjLyo.RowCount = 9
        Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ObjLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ObjLyo.Size = New System.Drawing.Size(109, 162)
        '
        'PrcAli
        '
        Me.PrcAli.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PrcAli.AutoSize = True
        Me.PrcAli.Location = New System.Drawing.Point(3, 0)
        Me.PrcAli.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.PrcAli.Name = "PrcAli"
        Me.PrcAli.Size = New System.Drawing.Size(83, 18)
        Me.PrcAli.Text = "Alignments"
        '
        'PrcSur
        '
        Me.PrcSur.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PrcSur.AutoSize = True
        Me.PrcSur.Location = New System.Drawing.Point(3, 126)
        Me.PrcSur.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.PrcSur.Name = "PrcSur"
        Me.PrcSur.Size = New System.Drawing.Size(74, 18)
        Me.PrcSur.Text = "Surfaces"
        '
        'PrcSit
        '
        Me.PrcSit.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PrcSit.AutoSize = True
        Me.PrcSit.Location = New System.Drawing.Point(3, 90)
        Me.PrcSit.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.PrcSit.Name = "PrcSit"
        Me.PrcSit.Size = New System.Drawing.Size(55, 18)
        Me.PrcSit.Text = "Sites"
        '
        'PrcAss
        '
        Me.PrcAss.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PrcAss.AutoSize = True
        Me.PrcAss.Location = New System.Drawing.Point(3, 18)
        Me.PrcAss.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.PrcAss.Name = "PrcAss"
        Me.PrcAss.Size = New System.Drawing.Size(84, 18)
        Me.PrcAss.Text = "Assemblies"
        '
        'PrcInt
        '
        Me.PrcInt.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PrcInt.AutoSize = True
        Me.PrcInt.Location = New System.Drawing.Point(3, 54)
        Me.PrcInt.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.PrcInt.Name = "PrcInt"
        Me.PrcInt.Size = New System.Drawing.Size(92, 18)
        Me.PrcInt.Text = "Intersections"
        '
        'PrcCor
        '
        Me.PrcCor.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PrcCor.AutoSize = True
        Me.PrcCor.Location = New System.Drawing.Point(3, 36)
        Me.PrcCor.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.PrcCor.Name = "PrcCor"
        Me.PrcCor.Size = New System.Drawing.Size(73, 18)
        Me.PrcCor.Text = "Corridors"
        '
        'PrcSub
        '
        Me.PrcSub.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PrcSub.AutoSize = True
        Me.PrcSub.Location = New System.Drawing.Point(3, 108)
        Me.PrcSub.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.PrcSub.Name = "PrcSub"
        Me.PrcSub.Size = New System.Drawing.Size(103, 18)
        Me.PrcSub.Text = "SubAssembiies"
        '
        'PrcSuc
        '
        Me.PrcSuc.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PrcSuc.AutoSize = True
        Me.PrcSuc.Location = New System.Drawing.Point(19, 144)
        Me.PrcSuc.Margin = New System.Windows.Forms.Padding(19, 0, 3, 0)
        Me.PrcSuc.Name = "PrcSuc"
        Me.PrcSuc.Size = New System.Drawing.Size(70, 18)
        Me.PrcSuc.Text = "Children"
        '
        'OptFrm
        '
        Me.OptFrm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OptFrm.AutoSize = True
        Me.OptFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OptFrm.Controls.Add(Me.OptLyo)
        Me.OptFrm.Location = New System.Drawing.Point(3, 293)
        Me.OptFrm.Name = "OptFrm"
        Me.OptFrm.Size = New System.Drawing.Size(115, 53)
        Me.OptFrm.Text = "Options"
        '
        'OptLyo
        '
        Me.OptLyo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OptLyo.AutoSize = True
        Me.OptLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OptLyo.ColumnCount = 1
        Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OptLyo.Controls.Add(Me.IncDes, 0, 1)
        Me.OptLyo.Controls.Add(Me.IncNam, 0, 0)
        Me.OptLyo.Location = New System.Drawing.Point(3, 16)
        Me.OptLyo.Name = "OptLyo"
        Me.OptLyo.RowCount = 2
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OptLyo.Size = New System.Drawing.Size(109, 36)
        '
        'IncDes
        '
        Me.IncDes.AutoSize = True
        Me.IncDes.Location = New System.Drawing.Point(3, 18)
        Me.IncDes.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.IncDes.Name = "IncDes"
        Me.IncDes.Size = New System.Drawing.Size(90, 18)
        Me.IncDes.Text = "Descriptions"
        '
        'IncNam
        '
        Me.IncNam.AutoSize = True
        Me.IncNam.Location = New System.Drawing.Point(3, 0)
        Me.IncNam.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.IncNam.Name = "IncNam"
        Me.IncNam.Size = New System.Drawing.Size(65, 18)
        Me.IncNam.Text = "Names"
        '
        'PrcGrd
        '
        Me.PrcGrd.AllowUserToAddRows = False
        Me.PrcGrd.AllowUserToDeleteRows = False
        Me.PrcGrd.AllowUserToResizeRows = False
        Me.PrcGrd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColObj, Me.ColTyp, Me.ColOld, Me.ColNew})
        Me.PrcGrd.Location = New System.Drawing.Point(124, 3)
        Me.PrcGrd.Name = "PrcGrd"
        Me.PrcGrd.RowHeadersVisible = False
        Me.FrmLyo.SetRowSpan(Me.PrcGrd, 4)
        Me.PrcGrd.Size = New System.Drawing.Size(644, 479)
        '
        'ColObj
        '
        Me.ColObj.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ColObj.HeaderText = "Object"
        Me.ColObj.Name = "ColObj"
        Me.ColObj.ReadOnly = True
        Me.ColObj.Width = 63
        '
        'ColTyp
        '
        Me.ColTyp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ColTyp.HeaderText = "Type"
        Me.ColTyp.Name = "ColTyp"
        Me.ColTyp.ReadOnly = True
        Me.ColTyp.Width = 56
        '
        'ColOld
        '
        Me.ColOld.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ColOld.HeaderText = "Old"
        Me.ColOld.Name = "ColOld"
        Me.ColOld.ReadOnly = True
        '
        'ColNew
        '
        Me.ColNew.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ColNew.HeaderText = "New"
        Me.ColNew.Name = "ColNew"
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
        Me.BtnLyo.Location = New System.Drawing.Point(268, 488)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(235, 30)
        '
        'Accept
        '
        Me.Accept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Accept.AutoSize = True
        Me.Accept.Location = New System.Drawing.Point(3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(72, 24)
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.AutoSize = True
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(81, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(72, 24)
        Me.Cancel.Text = "Cancel"
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.AutoSize = True
        Me.ShoHlp.Location = New System.Drawing.Point(159, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Size = New System.Drawing.Size(73, 24)
        Me.ShoHlp.Text = "Help ..."
        '
        'PrcChg
        '
        Me.PrcChg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrcChg.AutoSize = True
        Me.PrcChg.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrcChg.Location = New System.Drawing.Point(3, 352)
        Me.PrcChg.Name = "PrcChg"
        Me.PrcChg.Size = New System.Drawing.Size(115, 23)
        Me.PrcChg.Text = "Process"
        '
        'PrcPip
        '
        Me.PrcPip.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PrcPip.AutoSize = True
        Me.PrcPip.Location = New System.Drawing.Point(3, 72)
        Me.PrcPip.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.PrcPip.Name = "PrcPip"
        Me.PrcPip.Size = New System.Drawing.Size(98, 18)
        Me.PrcPip.Text = "PipeNetworks"
        '
        'CivObjReplace
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(777, 524)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(640, 480)
        Me.Name = "CivObjReplace"
        Me.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Civil Object Find/Replace"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.ObjFrm.ResumeLayout(False)
        Me.ObjFrm.PerformLayout()
        Me.ObjLyo.ResumeLayout(False)
        Me.ObjLyo.PerformLayout()
        Me.OptFrm.ResumeLayout(False)
        Me.OptFrm.PerformLayout()
        Me.OptLyo.ResumeLayout(False)
        Me.OptLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.BtnLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents ObjFrm As System.Windows.Forms.GroupBox
    Friend WithEvents ObjLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents PrcSur As System.Windows.Forms.CheckBox
    Public WithEvents PrcAli As System.Windows.Forms.CheckBox
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Public WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents OptFrm As System.Windows.Forms.GroupBox
    Friend WithEvents OptLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents IncDes As System.Windows.Forms.CheckBox
    Public WithEvents IncNam As System.Windows.Forms.CheckBox
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Accept As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents RepStr As System.Windows.Forms.TextBox
    Friend WithEvents FndLbl As System.Windows.Forms.Label
    Friend WithEvents RepLbl As System.Windows.Forms.Label
    Friend WithEvents FndStr As System.Windows.Forms.TextBox
    Friend WithEvents PrcChg As System.Windows.Forms.Button
    Public WithEvents PrcSit As System.Windows.Forms.CheckBox
    Public WithEvents PrcInt As System.Windows.Forms.CheckBox
    Public WithEvents PrcAss As System.Windows.Forms.CheckBox
    Public WithEvents PrcCor As System.Windows.Forms.CheckBox
    Public WithEvents PrcSub As System.Windows.Forms.CheckBox
    Public WithEvents PrcSuc As System.Windows.Forms.CheckBox
    Friend WithEvents ColObj As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColTyp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColOld As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColNew As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents PrcPip As System.Windows.Forms.CheckBox

End Class
