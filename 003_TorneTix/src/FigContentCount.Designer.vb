<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FigContentCount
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
        Me.FigLab = New System.Windows.Forms.Label()
        Me.FigLst = New System.Windows.Forms.ListBox()
        Me.FigAll = New System.Windows.Forms.Button()
        Me.FigNon = New System.Windows.Forms.Button()
        Me.CntFrm = New System.Windows.Forms.GroupBox()
        Me.CntBlk = New System.Windows.Forms.CheckBox()
        Me.CntPnt = New System.Windows.Forms.CheckBox()
        Me.CntTxt = New System.Windows.Forms.CheckBox()
        Me.ResGrd = New System.Windows.Forms.DataGridView()
        Me.ResFig = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ResObj = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ResCnt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.CntGen = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'FigLab
        '
        Me.FigLab.Name = "FigLab"
        Me.FigLab.Location = New System.Drawing.Point(8, 8)
        Me.FigLab.Size = New System.Drawing.Size(110, 20)
        Me.FigLab.Text = "Closed Figures:"
        '
        'FigLst
        '
        Me.FigLst.Name = "FigLst"
        Me.FigLst.Location = New System.Drawing.Point(8, 30)
        Me.FigLst.Size = New System.Drawing.Size(220, 300)
        Me.FigLst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.FigLst.IntegralHeight = False
        '
        'FigAll
        '
        Me.FigAll.Name = "FigAll"
        Me.FigAll.Location = New System.Drawing.Point(8, 336)
        Me.FigAll.Size = New System.Drawing.Size(70, 25)
        Me.FigAll.Text = "All"
        Me.FigAll.UseVisualStyleBackColor = True
        '
        'FigNon
        '
        Me.FigNon.Name = "FigNon"
        Me.FigNon.Location = New System.Drawing.Point(84, 336)
        Me.FigNon.Size = New System.Drawing.Size(70, 25)
        Me.FigNon.Text = "None"
        Me.FigNon.UseVisualStyleBackColor = True
        '
        'CntFrm
        '
        Me.CntFrm.Name = "CntFrm"
        Me.CntFrm.Location = New System.Drawing.Point(236, 8)
        Me.CntFrm.Size = New System.Drawing.Size(446, 60)
        Me.CntFrm.Text = "Count"
        '
        'CntBlk
        '
        Me.CntBlk.Name = "CntBlk"
        Me.CntBlk.Location = New System.Drawing.Point(10, 24)
        Me.CntBlk.Size = New System.Drawing.Size(150, 20)
        Me.CntBlk.Text = "Blocks"
        Me.CntBlk.UseVisualStyleBackColor = True
        '
        'CntPnt
        '
        Me.CntPnt.Name = "CntPnt"
        Me.CntPnt.Location = New System.Drawing.Point(160, 24)
        Me.CntPnt.Size = New System.Drawing.Size(150, 20)
        Me.CntPnt.Text = "Points"
        Me.CntPnt.UseVisualStyleBackColor = True
        '
        'CntTxt
        '
        Me.CntTxt.Name = "CntTxt"
        Me.CntTxt.Location = New System.Drawing.Point(310, 24)
        Me.CntTxt.Size = New System.Drawing.Size(150, 20)
        Me.CntTxt.Text = "Texts"
        Me.CntTxt.UseVisualStyleBackColor = True
        '
        'ResGrd
        '
        Me.ResGrd.Name = "ResGrd"
        Me.ResGrd.Location = New System.Drawing.Point(236, 74)
        Me.ResGrd.Size = New System.Drawing.Size(446, 256)
        Me.ResGrd.AllowUserToAddRows = False
        Me.ResGrd.AllowUserToDeleteRows = False
        Me.ResGrd.ReadOnly = True
        Me.ResGrd.RowHeadersVisible = False
        Me.ResGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        '
        'ResFig
        '
        Me.ResFig.Name = "ResFig"
        Me.ResFig.HeaderText = "Figure"
        '
        'ResObj
        '
        Me.ResObj.Name = "ResObj"
        Me.ResObj.HeaderText = "Object"
        '
        'ResCnt
        '
        Me.ResCnt.Name = "ResCnt"
        Me.ResCnt.HeaderText = "Count"
        '
        'ShoHlp
        '
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Location = New System.Drawing.Point(236, 336)
        Me.ShoHlp.Size = New System.Drawing.Size(90, 25)
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'CntGen
        '
        Me.CntGen.Name = "CntGen"
        Me.CntGen.Location = New System.Drawing.Point(496, 336)
        Me.CntGen.Size = New System.Drawing.Size(90, 25)
        Me.CntGen.Text = "Count"
        Me.CntGen.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Location = New System.Drawing.Point(592, 336)
        Me.Cancel.Size = New System.Drawing.Size(90, 25)
        Me.Cancel.Text = "Close"
        Me.Cancel.UseVisualStyleBackColor = True
        Me.ResGrd.Columns.Add(Me.ResFig)
        Me.ResGrd.Columns.Add(Me.ResObj)
        Me.ResGrd.Columns.Add(Me.ResCnt)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.CntGen)
        Me.Controls.Add(Me.ShoHlp)
        Me.Controls.Add(Me.ResGrd)
        Me.CntFrm.Controls.Add(Me.CntTxt)
        Me.CntFrm.Controls.Add(Me.CntPnt)
        Me.CntFrm.Controls.Add(Me.CntBlk)
        Me.Controls.Add(Me.CntFrm)
        Me.Controls.Add(Me.FigNon)
        Me.Controls.Add(Me.FigAll)
        Me.Controls.Add(Me.FigLst)
        Me.Controls.Add(Me.FigLab)
        '
        'FigContentCount
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(690, 370)
        Me.AcceptButton = Me.CntGen
        Me.CancelButton = Me.Cancel
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.Name = "FigContentCount"
        Me.Text = "Figure Content Count"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend FigLab As System.Windows.Forms.Label
    Friend WithEvents FigLst As System.Windows.Forms.ListBox
    Friend WithEvents FigAll As System.Windows.Forms.Button
    Friend WithEvents FigNon As System.Windows.Forms.Button
    Friend CntFrm As System.Windows.Forms.GroupBox
    Friend WithEvents CntBlk As System.Windows.Forms.CheckBox
    Friend WithEvents CntPnt As System.Windows.Forms.CheckBox
    Friend WithEvents CntTxt As System.Windows.Forms.CheckBox
    Friend WithEvents ResGrd As System.Windows.Forms.DataGridView
    Friend ResFig As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend ResObj As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend ResCnt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents CntGen As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
End Class
