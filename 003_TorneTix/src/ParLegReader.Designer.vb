<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParLegReader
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
        Me.TopBar = New System.Windows.Forms.ToolStrip()
        Me.TbrOpn = New System.Windows.Forms.ToolStripButton()
        Me.TbrPst = New System.Windows.Forms.ToolStripButton()
        Me.TbrNew = New System.Windows.Forms.ToolStripButton()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.TbrRed = New System.Windows.Forms.ToolStripButton()
        Me.TbrAcd = New System.Windows.Forms.ToolStripButton()
        Me.SepTwo = New System.Windows.Forms.ToolStripSeparator()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.SplCon = New System.Windows.Forms.SplitContainer()
        Me.RtfBox = New System.Windows.Forms.RichTextBox()
        Me.CalGrd = New System.Windows.Forms.DataGridView()
        Me.CalNum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CalTyp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CalBrg = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CalDis = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CalRad = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CalTrn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CloLyo = New System.Windows.Forms.FlowLayoutPanel()
        Me.CloLbl = New System.Windows.Forms.Label()
        Me.CloVal = New System.Windows.Forms.Label()
        Me.TooTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TopBar.SuspendLayout()
        CType(Me.SplCon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplCon.Panel1.SuspendLayout()
        Me.SplCon.Panel2.SuspendLayout()
        Me.SplCon.SuspendLayout()
        CType(Me.CalGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CloLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'TopBar
        '
        Me.TopBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrOpn, Me.TbrPst, Me.TbrNew, Me.SepOne, Me.TbrRed, Me.TbrAcd, Me.SepTwo, Me.ShoHlp})
        Me.TopBar.Location = New System.Drawing.Point(0, 0)
        Me.TopBar.Name = "TopBar"
        Me.TopBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TopBar.Size = New System.Drawing.Size(784, 25)
        '
        'TbrOpn
        '
        Me.TbrOpn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TbrOpn.Name = "TbrOpn"
        Me.TbrOpn.Text = "Open"
        Me.TbrOpn.ToolTipText = "Open a text file of a legal description"
        '
        'TbrPst
        '
        Me.TbrPst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TbrPst.Name = "TbrPst"
        Me.TbrPst.Text = "Paste"
        Me.TbrPst.ToolTipText = "Paste the legal description from the clipboard"
        '
        'TbrNew
        '
        Me.TbrNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TbrNew.Name = "TbrNew"
        Me.TbrNew.Text = "Clear"
        Me.TbrNew.ToolTipText = "Clear Content"
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        '
        'TbrRed
        '
        Me.TbrRed.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TbrRed.Name = "TbrRed"
        Me.TbrRed.Text = "Read"
        Me.TbrRed.ToolTipText = "Read the calls of the description"
        '
        'TbrAcd
        '
        Me.TbrAcd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TbrAcd.Name = "TbrAcd"
        Me.TbrAcd.Text = "Draw"
        Me.TbrAcd.ToolTipText = "Draw the calls as a polyline"
        '
        'SepTwo
        '
        Me.SepTwo.Name = "SepTwo"
        '
        'ShoHlp
        '
        Me.ShoHlp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Text = "Help"
        '
        'SplCon
        '
        Me.SplCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplCon.Location = New System.Drawing.Point(0, 25)
        Me.SplCon.Name = "SplCon"
        '
        'SplCon.Panel1
        '
        Me.SplCon.Panel1.Controls.Add(Me.RtfBox)
        '
        'SplCon.Panel2
        '
        Me.SplCon.Panel2.Controls.Add(Me.CalGrd)
        Me.SplCon.Size = New System.Drawing.Size(784, 411)
        Me.SplCon.SplitterDistance = 380
        '
        'RtfBox
        '
        Me.RtfBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RtfBox.Font = New System.Drawing.Font("Times New Roman", 11.0!)
        Me.RtfBox.Name = "RtfBox"
        Me.RtfBox.Text = ""
        '
        'CalGrd
        '
        Me.CalGrd.AllowUserToAddRows = False
        Me.CalGrd.AllowUserToDeleteRows = False
        Me.CalGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.CalGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CalNum, Me.CalTyp, Me.CalBrg, Me.CalDis, Me.CalRad, Me.CalTrn})
        Me.CalGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CalGrd.Name = "CalGrd"
        Me.CalGrd.ReadOnly = True
        Me.CalGrd.RowHeadersVisible = False
        '
        'CalNum
        '
        Me.CalNum.HeaderText = "#"
        Me.CalNum.Name = "CalNum"
        '
        'CalTyp
        '
        Me.CalTyp.HeaderText = "Type"
        Me.CalTyp.Name = "CalTyp"
        '
        'CalBrg
        '
        Me.CalBrg.HeaderText = "Bearing"
        Me.CalBrg.Name = "CalBrg"
        '
        'CalDis
        '
        Me.CalDis.HeaderText = "Distance"
        Me.CalDis.Name = "CalDis"
        '
        'CalRad
        '
        Me.CalRad.HeaderText = "Radius"
        Me.CalRad.Name = "CalRad"
        '
        'CalTrn
        '
        Me.CalTrn.HeaderText = "Turn"
        Me.CalTrn.Name = "CalTrn"
        '
        'CloLyo
        '
        Me.CloLyo.AutoSize = True
        Me.CloLyo.Controls.Add(Me.CloLbl)
        Me.CloLyo.Controls.Add(Me.CloVal)
        Me.CloLyo.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CloLyo.Name = "CloLyo"
        '
        'CloLbl
        '
        Me.CloLbl.AutoSize = True
        Me.CloLbl.Name = "CloLbl"
        Me.CloLbl.Text = "Closure:"
        '
        'CloVal
        '
        Me.CloVal.AutoSize = True
        Me.CloVal.Name = "CloVal"
        Me.CloVal.Text = "."
        '
        'ParLegReader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 461)
        Me.Controls.Add(Me.SplCon)
        Me.Controls.Add(Me.CloLyo)
        Me.Controls.Add(Me.TopBar)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "ParLegReader"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Legal Reader"
        Me.TopBar.ResumeLayout(False)
        Me.TopBar.PerformLayout()
        Me.SplCon.Panel1.ResumeLayout(False)
        Me.SplCon.Panel2.ResumeLayout(False)
        CType(Me.SplCon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplCon.ResumeLayout(False)
        CType(Me.CalGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CloLyo.ResumeLayout(False)
        Me.CloLyo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TopBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrOpn As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrPst As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrRed As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrAcd As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents SplCon As System.Windows.Forms.SplitContainer
    Friend WithEvents RtfBox As System.Windows.Forms.RichTextBox
    Friend WithEvents CalGrd As System.Windows.Forms.DataGridView
    Friend WithEvents CalNum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CalTyp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CalBrg As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CalDis As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CalRad As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CalTrn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CloLyo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents CloLbl As System.Windows.Forms.Label
    Friend WithEvents CloVal As System.Windows.Forms.Label
    Friend WithEvents TooTip As System.Windows.Forms.ToolTip
End Class
