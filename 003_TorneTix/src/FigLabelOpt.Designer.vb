<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FigLabelOpt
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ObjFrm = New System.Windows.Forms.GroupBox()
        Me.LabArc = New System.Windows.Forms.CheckBox()
        Me.LabLin = New System.Windows.Forms.CheckBox()
        Me.LabFac = New System.Windows.Forms.CheckBox()
        Me.LabFea = New System.Windows.Forms.CheckBox()
        Me.LabPln = New System.Windows.Forms.CheckBox()
        Me.LabPl3 = New System.Windows.Forms.CheckBox()
        Me.RefObj = New System.Windows.Forms.CheckBox()
        Me.SegFrm = New System.Windows.Forms.GroupBox()
        Me.DrwSeg = New System.Windows.Forms.CheckBox()
        Me.SegArr = New System.Windows.Forms.CheckBox()
        Me.SegGrd = New System.Windows.Forms.CheckBox()
        Me.SegDis = New System.Windows.Forms.CheckBox()
        Me.DrwCol = New System.Windows.Forms.CheckBox()
        Me.MinLab = New System.Windows.Forms.Label()
        Me.MinLen = New System.Windows.Forms.NumericUpDown()
        Me.VtxFrm = New System.Windows.Forms.GroupBox()
        Me.DrwVtx = New System.Windows.Forms.CheckBox()
        Me.VtxTic = New System.Windows.Forms.CheckBox()
        Me.VtxSta = New System.Windows.Forms.CheckBox()
        Me.VtxElv = New System.Windows.Forms.CheckBox()
        Me.VtxLhl = New System.Windows.Forms.CheckBox()
        Me.VtxOhl = New System.Windows.Forms.CheckBox()
        Me.ColFrm = New System.Windows.Forms.GroupBox()
        Me.WrkGrd = New System.Windows.Forms.DataGridView()
        Me.ColVal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColRed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColGre = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColBlu = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MinLab2 = New System.Windows.Forms.Label()
        Me.MinVal = New System.Windows.Forms.TextBox()
        Me.MaxLab = New System.Windows.Forms.Label()
        Me.MaxVal = New System.Windows.Forms.TextBox()
        Me.IntLab = New System.Windows.Forms.Label()
        Me.IntVal = New System.Windows.Forms.TextBox()
        Me.RngMin = New System.Windows.Forms.Button()
        Me.RngMax = New System.Windows.Forms.Button()
        Me.ColBar = New System.Windows.Forms.ToolStrip()
        Me.RngBld = New System.Windows.Forms.ToolStripButton()
        Me.GenSmp = New System.Windows.Forms.ToolStripButton()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ColDlg = New System.Windows.Forms.ColorDialog()
        Me.SuspendLayout()
        '
        'ObjFrm
        '
        Me.ObjFrm.Name = "ObjFrm"
        Me.ObjFrm.Location = New System.Drawing.Point(8, 8)
        Me.ObjFrm.Size = New System.Drawing.Size(170, 190)
        Me.ObjFrm.Text = "Objects"
        '
        'LabArc
        '
        Me.LabArc.Name = "LabArc"
        Me.LabArc.Location = New System.Drawing.Point(10, 20)
        Me.LabArc.Size = New System.Drawing.Size(150, 20)
        Me.LabArc.Text = "Arcs"
        Me.LabArc.UseVisualStyleBackColor = True
        '
        'LabLin
        '
        Me.LabLin.Name = "LabLin"
        Me.LabLin.Location = New System.Drawing.Point(10, 43)
        Me.LabLin.Size = New System.Drawing.Size(150, 20)
        Me.LabLin.Text = "Lines"
        Me.LabLin.UseVisualStyleBackColor = True
        '
        'LabFac
        '
        Me.LabFac.Name = "LabFac"
        Me.LabFac.Location = New System.Drawing.Point(10, 66)
        Me.LabFac.Size = New System.Drawing.Size(150, 20)
        Me.LabFac.Text = "3D Faces"
        Me.LabFac.UseVisualStyleBackColor = True
        '
        'LabFea
        '
        Me.LabFea.Name = "LabFea"
        Me.LabFea.Location = New System.Drawing.Point(10, 89)
        Me.LabFea.Size = New System.Drawing.Size(150, 20)
        Me.LabFea.Text = "Feature Lines"
        Me.LabFea.UseVisualStyleBackColor = True
        '
        'LabPln
        '
        Me.LabPln.Name = "LabPln"
        Me.LabPln.Location = New System.Drawing.Point(10, 112)
        Me.LabPln.Size = New System.Drawing.Size(150, 20)
        Me.LabPln.Text = "Polylines"
        Me.LabPln.UseVisualStyleBackColor = True
        '
        'LabPl3
        '
        Me.LabPl3.Name = "LabPl3"
        Me.LabPl3.Location = New System.Drawing.Point(10, 135)
        Me.LabPl3.Size = New System.Drawing.Size(150, 20)
        Me.LabPl3.Text = "3D Polylines"
        Me.LabPl3.UseVisualStyleBackColor = True
        '
        'RefObj
        '
        Me.RefObj.Name = "RefObj"
        Me.RefObj.Location = New System.Drawing.Point(10, 158)
        Me.RefObj.Size = New System.Drawing.Size(150, 20)
        Me.RefObj.Text = "Reference Objects"
        Me.RefObj.UseVisualStyleBackColor = True
        '
        'SegFrm
        '
        Me.SegFrm.Name = "SegFrm"
        Me.SegFrm.Location = New System.Drawing.Point(186, 8)
        Me.SegFrm.Size = New System.Drawing.Size(170, 190)
        Me.SegFrm.Text = "Segments"
        '
        'DrwSeg
        '
        Me.DrwSeg.Name = "DrwSeg"
        Me.DrwSeg.Location = New System.Drawing.Point(10, 20)
        Me.DrwSeg.Size = New System.Drawing.Size(150, 20)
        Me.DrwSeg.Text = "Label Segments"
        Me.DrwSeg.UseVisualStyleBackColor = True
        '
        'SegArr
        '
        Me.SegArr.Name = "SegArr"
        Me.SegArr.Location = New System.Drawing.Point(10, 43)
        Me.SegArr.Size = New System.Drawing.Size(150, 20)
        Me.SegArr.Text = "Arrows"
        Me.SegArr.UseVisualStyleBackColor = True
        '
        'SegGrd
        '
        Me.SegGrd.Name = "SegGrd"
        Me.SegGrd.Location = New System.Drawing.Point(10, 66)
        Me.SegGrd.Size = New System.Drawing.Size(150, 20)
        Me.SegGrd.Text = "Grades"
        Me.SegGrd.UseVisualStyleBackColor = True
        '
        'SegDis
        '
        Me.SegDis.Name = "SegDis"
        Me.SegDis.Location = New System.Drawing.Point(10, 89)
        Me.SegDis.Size = New System.Drawing.Size(150, 20)
        Me.SegDis.Text = "Distances"
        Me.SegDis.UseVisualStyleBackColor = True
        '
        'DrwCol
        '
        Me.DrwCol.Name = "DrwCol"
        Me.DrwCol.Location = New System.Drawing.Point(10, 112)
        Me.DrwCol.Size = New System.Drawing.Size(150, 20)
        Me.DrwCol.Text = "Colour By Slope"
        Me.DrwCol.UseVisualStyleBackColor = True
        '
        'MinLab
        '
        Me.MinLab.Name = "MinLab"
        Me.MinLab.Location = New System.Drawing.Point(10, 140)
        Me.MinLab.Size = New System.Drawing.Size(70, 20)
        Me.MinLab.Text = "Min Length:"
        '
        'MinLen
        '
        Me.MinLen.Name = "MinLen"
        Me.MinLen.Location = New System.Drawing.Point(80, 138)
        Me.MinLen.Size = New System.Drawing.Size(80, 20)
        Me.MinLen.DecimalPlaces = 3
        Me.MinLen.Maximum = New Decimal(1000000)
        '
        'VtxFrm
        '
        Me.VtxFrm.Name = "VtxFrm"
        Me.VtxFrm.Location = New System.Drawing.Point(364, 8)
        Me.VtxFrm.Size = New System.Drawing.Size(170, 190)
        Me.VtxFrm.Text = "Vertices"
        '
        'DrwVtx
        '
        Me.DrwVtx.Name = "DrwVtx"
        Me.DrwVtx.Location = New System.Drawing.Point(10, 20)
        Me.DrwVtx.Size = New System.Drawing.Size(150, 20)
        Me.DrwVtx.Text = "Label Vertices"
        Me.DrwVtx.UseVisualStyleBackColor = True
        '
        'VtxTic
        '
        Me.VtxTic.Name = "VtxTic"
        Me.VtxTic.Location = New System.Drawing.Point(10, 43)
        Me.VtxTic.Size = New System.Drawing.Size(150, 20)
        Me.VtxTic.Text = "Ticks"
        Me.VtxTic.UseVisualStyleBackColor = True
        '
        'VtxSta
        '
        Me.VtxSta.Name = "VtxSta"
        Me.VtxSta.Location = New System.Drawing.Point(10, 66)
        Me.VtxSta.Size = New System.Drawing.Size(150, 20)
        Me.VtxSta.Text = "Stations"
        Me.VtxSta.UseVisualStyleBackColor = True
        '
        'VtxElv
        '
        Me.VtxElv.Name = "VtxElv"
        Me.VtxElv.Location = New System.Drawing.Point(10, 89)
        Me.VtxElv.Size = New System.Drawing.Size(150, 20)
        Me.VtxElv.Text = "Elevations"
        Me.VtxElv.UseVisualStyleBackColor = True
        '
        'VtxLhl
        '
        Me.VtxLhl.Name = "VtxLhl"
        Me.VtxLhl.Location = New System.Drawing.Point(10, 112)
        Me.VtxLhl.Size = New System.Drawing.Size(150, 20)
        Me.VtxLhl.Text = "Low/High Lines"
        Me.VtxLhl.UseVisualStyleBackColor = True
        '
        'VtxOhl
        '
        Me.VtxOhl.Name = "VtxOhl"
        Me.VtxOhl.Location = New System.Drawing.Point(10, 135)
        Me.VtxOhl.Size = New System.Drawing.Size(150, 20)
        Me.VtxOhl.Text = "Low/High Only"
        Me.VtxOhl.UseVisualStyleBackColor = True
        '
        'ColFrm
        '
        Me.ColFrm.Name = "ColFrm"
        Me.ColFrm.Location = New System.Drawing.Point(8, 204)
        Me.ColFrm.Size = New System.Drawing.Size(526, 230)
        Me.ColFrm.Text = "Slope Colours"
        '
        'WrkGrd
        '
        Me.WrkGrd.Name = "WrkGrd"
        Me.WrkGrd.Location = New System.Drawing.Point(10, 20)
        Me.WrkGrd.Size = New System.Drawing.Size(330, 200)
        Me.WrkGrd.AllowUserToAddRows = True
        Me.WrkGrd.RowHeadersVisible = False
        Me.WrkGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        '
        'ColVal
        '
        Me.ColVal.Name = "ColVal"
        Me.ColVal.HeaderText = "Slope"
        '
        'ColRed
        '
        Me.ColRed.Name = "ColRed"
        Me.ColRed.HeaderText = "Red"
        '
        'ColGre
        '
        Me.ColGre.Name = "ColGre"
        Me.ColGre.HeaderText = "Green"
        '
        'ColBlu
        '
        Me.ColBlu.Name = "ColBlu"
        Me.ColBlu.HeaderText = "Blue"
        '
        'MinLab2
        '
        Me.MinLab2.Name = "MinLab2"
        Me.MinLab2.Location = New System.Drawing.Point(350, 22)
        Me.MinLab2.Size = New System.Drawing.Size(70, 20)
        Me.MinLab2.Text = "Minimum:"
        '
        'MinVal
        '
        Me.MinVal.Name = "MinVal"
        Me.MinVal.Location = New System.Drawing.Point(425, 20)
        Me.MinVal.Size = New System.Drawing.Size(60, 20)
        '
        'MaxLab
        '
        Me.MaxLab.Name = "MaxLab"
        Me.MaxLab.Location = New System.Drawing.Point(350, 48)
        Me.MaxLab.Size = New System.Drawing.Size(70, 20)
        Me.MaxLab.Text = "Maximum:"
        '
        'MaxVal
        '
        Me.MaxVal.Name = "MaxVal"
        Me.MaxVal.Location = New System.Drawing.Point(425, 46)
        Me.MaxVal.Size = New System.Drawing.Size(60, 20)
        '
        'IntLab
        '
        Me.IntLab.Name = "IntLab"
        Me.IntLab.Location = New System.Drawing.Point(350, 74)
        Me.IntLab.Size = New System.Drawing.Size(70, 20)
        Me.IntLab.Text = "Interval:"
        '
        'IntVal
        '
        Me.IntVal.Name = "IntVal"
        Me.IntVal.Location = New System.Drawing.Point(425, 72)
        Me.IntVal.Size = New System.Drawing.Size(60, 20)
        '
        'RngMin
        '
        Me.RngMin.Name = "RngMin"
        Me.RngMin.Location = New System.Drawing.Point(350, 100)
        Me.RngMin.Size = New System.Drawing.Size(60, 23)
        Me.RngMin.Text = ""
        Me.RngMin.UseVisualStyleBackColor = True
        '
        'RngMax
        '
        Me.RngMax.Name = "RngMax"
        Me.RngMax.Location = New System.Drawing.Point(425, 100)
        Me.RngMax.Size = New System.Drawing.Size(60, 23)
        Me.RngMax.Text = ""
        Me.RngMax.UseVisualStyleBackColor = True
        '
        'ColBar
        '
        Me.ColBar.Name = "ColBar"
        Me.ColBar.Location = New System.Drawing.Point(350, 130)
        Me.ColBar.Size = New System.Drawing.Size(150, 25)
        Me.ColBar.Dock = System.Windows.Forms.DockStyle.None
        Me.ColBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        '
        'RngBld
        '
        Me.RngBld.Name = "RngBld"
        Me.RngBld.Text = "Build"
        Me.RngBld.ToolTipText = "Build the range rows"
        Me.RngBld.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'GenSmp
        '
        Me.GenSmp.Name = "GenSmp"
        Me.GenSmp.Text = "Sample"
        Me.GenSmp.ToolTipText = "Show the row colours"
        Me.GenSmp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'ShoHlp
        '
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Location = New System.Drawing.Point(8, 442)
        Me.ShoHlp.Size = New System.Drawing.Size(75, 25)
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'Accept
        '
        Me.Accept.Name = "Accept"
        Me.Accept.Location = New System.Drawing.Point(378, 442)
        Me.Accept.Size = New System.Drawing.Size(75, 25)
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Location = New System.Drawing.Point(459, 442)
        Me.Cancel.Size = New System.Drawing.Size(75, 25)
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ColDlg
        '
        Me.WrkGrd.Columns.Add(Me.ColVal)
        Me.WrkGrd.Columns.Add(Me.ColRed)
        Me.WrkGrd.Columns.Add(Me.ColGre)
        Me.WrkGrd.Columns.Add(Me.ColBlu)
        Me.ColBar.Items.Add(Me.RngBld)
        Me.ColBar.Items.Add(Me.GenSmp)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.Accept)
        Me.Controls.Add(Me.ShoHlp)
        Me.ColFrm.Controls.Add(Me.ColBar)
        Me.ColFrm.Controls.Add(Me.RngMax)
        Me.ColFrm.Controls.Add(Me.RngMin)
        Me.ColFrm.Controls.Add(Me.IntVal)
        Me.ColFrm.Controls.Add(Me.IntLab)
        Me.ColFrm.Controls.Add(Me.MaxVal)
        Me.ColFrm.Controls.Add(Me.MaxLab)
        Me.ColFrm.Controls.Add(Me.MinVal)
        Me.ColFrm.Controls.Add(Me.MinLab2)
        Me.ColFrm.Controls.Add(Me.WrkGrd)
        Me.Controls.Add(Me.ColFrm)
        Me.VtxFrm.Controls.Add(Me.VtxOhl)
        Me.VtxFrm.Controls.Add(Me.VtxLhl)
        Me.VtxFrm.Controls.Add(Me.VtxElv)
        Me.VtxFrm.Controls.Add(Me.VtxSta)
        Me.VtxFrm.Controls.Add(Me.VtxTic)
        Me.VtxFrm.Controls.Add(Me.DrwVtx)
        Me.Controls.Add(Me.VtxFrm)
        Me.SegFrm.Controls.Add(Me.MinLen)
        Me.SegFrm.Controls.Add(Me.MinLab)
        Me.SegFrm.Controls.Add(Me.DrwCol)
        Me.SegFrm.Controls.Add(Me.SegDis)
        Me.SegFrm.Controls.Add(Me.SegGrd)
        Me.SegFrm.Controls.Add(Me.SegArr)
        Me.SegFrm.Controls.Add(Me.DrwSeg)
        Me.Controls.Add(Me.SegFrm)
        Me.ObjFrm.Controls.Add(Me.RefObj)
        Me.ObjFrm.Controls.Add(Me.LabPl3)
        Me.ObjFrm.Controls.Add(Me.LabPln)
        Me.ObjFrm.Controls.Add(Me.LabFea)
        Me.ObjFrm.Controls.Add(Me.LabFac)
        Me.ObjFrm.Controls.Add(Me.LabLin)
        Me.ObjFrm.Controls.Add(Me.LabArc)
        Me.Controls.Add(Me.ObjFrm)
        '
        'FigLabelOpt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(542, 475)
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.Name = "FigLabelOpt"
        Me.Text = "Figure Label Options"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend ObjFrm As System.Windows.Forms.GroupBox
    Friend WithEvents LabArc As System.Windows.Forms.CheckBox
    Friend WithEvents LabLin As System.Windows.Forms.CheckBox
    Friend WithEvents LabFac As System.Windows.Forms.CheckBox
    Friend WithEvents LabFea As System.Windows.Forms.CheckBox
    Friend WithEvents LabPln As System.Windows.Forms.CheckBox
    Friend WithEvents LabPl3 As System.Windows.Forms.CheckBox
    Friend WithEvents RefObj As System.Windows.Forms.CheckBox
    Friend SegFrm As System.Windows.Forms.GroupBox
    Friend WithEvents DrwSeg As System.Windows.Forms.CheckBox
    Friend WithEvents SegArr As System.Windows.Forms.CheckBox
    Friend WithEvents SegGrd As System.Windows.Forms.CheckBox
    Friend WithEvents SegDis As System.Windows.Forms.CheckBox
    Friend WithEvents DrwCol As System.Windows.Forms.CheckBox
    Friend MinLab As System.Windows.Forms.Label
    Friend WithEvents MinLen As System.Windows.Forms.NumericUpDown
    Friend VtxFrm As System.Windows.Forms.GroupBox
    Friend WithEvents DrwVtx As System.Windows.Forms.CheckBox
    Friend WithEvents VtxTic As System.Windows.Forms.CheckBox
    Friend WithEvents VtxSta As System.Windows.Forms.CheckBox
    Friend WithEvents VtxElv As System.Windows.Forms.CheckBox
    Friend WithEvents VtxLhl As System.Windows.Forms.CheckBox
    Friend WithEvents VtxOhl As System.Windows.Forms.CheckBox
    Friend ColFrm As System.Windows.Forms.GroupBox
    Friend WithEvents WrkGrd As System.Windows.Forms.DataGridView
    Friend ColVal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend ColRed As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend ColGre As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend ColBlu As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend MinLab2 As System.Windows.Forms.Label
    Friend WithEvents MinVal As System.Windows.Forms.TextBox
    Friend MaxLab As System.Windows.Forms.Label
    Friend WithEvents MaxVal As System.Windows.Forms.TextBox
    Friend IntLab As System.Windows.Forms.Label
    Friend WithEvents IntVal As System.Windows.Forms.TextBox
    Friend WithEvents RngMin As System.Windows.Forms.Button
    Friend WithEvents RngMax As System.Windows.Forms.Button
    Friend WithEvents ColBar As System.Windows.Forms.ToolStrip
    Friend WithEvents RngBld As System.Windows.Forms.ToolStripButton
    Friend WithEvents GenSmp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ColDlg As System.Windows.Forms.ColorDialog
End Class
