<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FigDetReport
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
        Me.VerSpl = New System.Windows.Forms.SplitContainer()
        Me.HorSpl = New System.Windows.Forms.SplitContainer()
        Me.FigLst = New System.Windows.Forms.ListBox()
        Me.FldBar = New System.Windows.Forms.ToolStrip()
        Me.FldTop = New System.Windows.Forms.ToolStripButton()
        Me.FldUpp = New System.Windows.Forms.ToolStripButton()
        Me.FldDnn = New System.Windows.Forms.ToolStripButton()
        Me.FldBot = New System.Windows.Forms.ToolStripButton()
        Me.FldGrd = New System.Windows.Forms.DataGridView()
        Me.FldKey = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FldTog = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.FldHdr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TopBar = New System.Windows.Forms.ToolStrip()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.TbrBro = New System.Windows.Forms.ToolStripButton()
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrMtx = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.NumDec = New System.Windows.Forms.ToolStripComboBox()
        Me.ShoHlp = New System.Windows.Forms.ToolStripButton()
        Me.WebWin = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'VerSpl
        '
        Me.VerSpl.Name = "VerSpl"
        Me.VerSpl.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'HorSpl
        '
        Me.HorSpl.Name = "HorSpl"
        Me.HorSpl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HorSpl.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'FigLst
        '
        Me.FigLst.Name = "FigLst"
        Me.FigLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FigLst.IntegralHeight = False
        '
        'FldBar
        '
        Me.FldBar.Name = "FldBar"
        Me.FldBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.FldBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        '
        'FldTop
        '
        Me.FldTop.Name = "FldTop"
        Me.FldTop.Text = "Top"
        Me.FldTop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'FldUpp
        '
        Me.FldUpp.Name = "FldUpp"
        Me.FldUpp.Text = "Up"
        Me.FldUpp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'FldDnn
        '
        Me.FldDnn.Name = "FldDnn"
        Me.FldDnn.Text = "Down"
        Me.FldDnn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'FldBot
        '
        Me.FldBot.Name = "FldBot"
        Me.FldBot.Text = "Bottom"
        Me.FldBot.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'FldGrd
        '
        Me.FldGrd.Name = "FldGrd"
        Me.FldGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FldGrd.AllowUserToAddRows = False
        Me.FldGrd.AllowUserToDeleteRows = False
        Me.FldGrd.RowHeadersVisible = False
        Me.FldGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        '
        'FldKey
        '
        Me.FldKey.Name = "FldKey"
        Me.FldKey.HeaderText = "Field"
        Me.FldKey.ReadOnly = True
        Me.FldKey.Visible = False
        '
        'FldTog
        '
        Me.FldTog.Name = "FldTog"
        Me.FldTog.HeaderText = "Use"
        Me.FldTog.FillWeight = 30
        '
        'FldHdr
        '
        Me.FldHdr.Name = "FldHdr"
        Me.FldHdr.HeaderText = "Header"
        '
        'TopBar
        '
        Me.TopBar.Name = "TopBar"
        Me.TopBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        '
        'TbrSav
        '
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Text = "Save"
        Me.TbrSav.ToolTipText = "Save the report as a file"
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'TbrBro
        '
        Me.TbrBro.Name = "TbrBro"
        Me.TbrBro.Text = "Browser"
        Me.TbrBro.ToolTipText = "Show the report in the web browser"
        Me.TbrBro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'TbrCpy
        '
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Text = "Copy"
        Me.TbrCpy.ToolTipText = "Copy the report to the clipboard"
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'TbrMtx
        '
        Me.TbrMtx.Name = "TbrMtx"
        Me.TbrMtx.Text = "Mtext"
        Me.TbrMtx.ToolTipText = "Send the report to an Mtext"
        Me.TbrMtx.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'TbrExl
        '
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Text = "Excel"
        Me.TbrExl.ToolTipText = "Send the report to Excel"
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'TbrWrd
        '
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Text = "Word"
        Me.TbrWrd.ToolTipText = "Send the report to Word"
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'NumDec
        '
        Me.NumDec.Name = "NumDec"
        Me.NumDec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NumDec.AutoSize = False
        Me.NumDec.Width = 50
        Me.NumDec.ToolTipText = "Decimals"
        Me.NumDec.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8"})
        '
        'ShoHlp
        '
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.ToolTipText = "Help"
        Me.ShoHlp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        '
        'WebWin
        '
        Me.WebWin.Name = "WebWin"
        Me.WebWin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebWin.MinimumSize = New System.Drawing.Size(20, 20)
        Me.FldBar.Items.Add(Me.FldTop)
        Me.FldBar.Items.Add(Me.FldUpp)
        Me.FldBar.Items.Add(Me.FldDnn)
        Me.FldBar.Items.Add(Me.FldBot)
        Me.FldGrd.Columns.Add(Me.FldKey)
        Me.FldGrd.Columns.Add(Me.FldTog)
        Me.FldGrd.Columns.Add(Me.FldHdr)
        Me.TopBar.Items.Add(Me.TbrSav)
        Me.TopBar.Items.Add(Me.TbrBro)
        Me.TopBar.Items.Add(Me.TbrCpy)
        Me.TopBar.Items.Add(Me.TbrMtx)
        Me.TopBar.Items.Add(Me.TbrExl)
        Me.TopBar.Items.Add(Me.TbrWrd)
        Me.TopBar.Items.Add(Me.NumDec)
        Me.TopBar.Items.Add(Me.ShoHlp)
        Me.VerSpl.Panel2.Controls.Add(Me.WebWin)
        Me.VerSpl.Panel2.Controls.Add(Me.TopBar)
        Me.HorSpl.Panel2.Controls.Add(Me.FldGrd)
        Me.HorSpl.Panel2.Controls.Add(Me.FldBar)
        Me.HorSpl.Panel1.Controls.Add(Me.FigLst)
        Me.VerSpl.Panel1.Controls.Add(Me.HorSpl)
        Me.Controls.Add(Me.VerSpl)
        '
        'FigDetReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(838, 560)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.Name = "FigDetReport"
        Me.Text = "Figure Details Report"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents VerSpl As System.Windows.Forms.SplitContainer
    Friend WithEvents HorSpl As System.Windows.Forms.SplitContainer
    Friend WithEvents FigLst As System.Windows.Forms.ListBox
    Friend WithEvents FldBar As System.Windows.Forms.ToolStrip
    Friend WithEvents FldTop As System.Windows.Forms.ToolStripButton
    Friend WithEvents FldUpp As System.Windows.Forms.ToolStripButton
    Friend WithEvents FldDnn As System.Windows.Forms.ToolStripButton
    Friend WithEvents FldBot As System.Windows.Forms.ToolStripButton
    Friend WithEvents FldGrd As System.Windows.Forms.DataGridView
    Friend FldKey As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend FldTog As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend FldHdr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TopBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrBro As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrMtx As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents NumDec As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents WebWin As System.Windows.Forms.WebBrowser
End Class
