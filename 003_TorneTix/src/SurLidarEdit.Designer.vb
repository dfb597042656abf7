<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SurLidarEdit
    Inherits System.Windows.Forms.UserControl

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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LidFil = New System.Windows.Forms.TextBox()
        Me.LidBrw = New System.Windows.Forms.Button()
        Me.LidLod = New System.Windows.Forms.Button()
        Me.LidInf = New System.Windows.Forms.Label()
        Me.ClsLst = New System.Windows.Forms.CheckedListBox()
        Me.ClsLbl = New System.Windows.Forms.Label()
        Me.ClsNew = New System.Windows.Forms.NumericUpDown()
        Me.BtnLyo = New System.Windows.Forms.FlowLayoutPanel()
        Me.ClsRec = New System.Windows.Forms.Button()
        Me.ClsDel = New System.Windows.Forms.Button()
        Me.FrmLyo.SuspendLayout()
        CType(Me.ClsNew, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 3
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 5
        '
        'LidFil
        '
        Me.LidFil.Name = "LidFil"
        Me.LidFil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.LidFil, 0, 0)
        '
        'LidBrw
        '
        Me.LidBrw.Name = "LidBrw"
        Me.LidBrw.Text = "..."
        Me.LidBrw.Width = 30
        Me.LidBrw.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.LidBrw, 1, 0)
        '
        'LidLod
        '
        Me.LidLod.Name = "LidLod"
        Me.LidLod.Text = "Load"
        Me.LidLod.UseVisualStyleBackColor = True
        Me.FrmLyo.Controls.Add(Me.LidLod, 2, 0)
        '
        'LidInf
        '
        Me.LidInf.Name = "LidInf"
        Me.LidInf.AutoSize = True
        Me.LidInf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.LidInf, 0, 1)
        Me.FrmLyo.SetColumnSpan(Me.LidInf, 3)
        '
        'ClsLst
        '
        Me.ClsLst.Name = "ClsLst"
        Me.ClsLst.CheckOnClick = True
        Me.ClsLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClsLst.Height = 160
        Me.FrmLyo.Controls.Add(Me.ClsLst, 0, 2)
        Me.FrmLyo.SetColumnSpan(Me.ClsLst, 3)
        '
        'ClsLbl
        '
        Me.ClsLbl.Name = "ClsLbl"
        Me.ClsLbl.Text = "New Class"
        Me.ClsLbl.AutoSize = True
        Me.ClsLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.FrmLyo.Controls.Add(Me.ClsLbl, 0, 3)
        '
        'ClsNew
        '
        Me.ClsNew.Name = "ClsNew"
        Me.ClsNew.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ClsNew.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.ClsNew.Value = New Decimal(New Integer() {2, 0, 0, 0})
        Me.ClsNew.Width = 60
        Me.FrmLyo.Controls.Add(Me.ClsNew, 1, 3)
        Me.FrmLyo.SetColumnSpan(Me.ClsNew, 2)
        '
        'BtnLyo
        '
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnLyo.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.BtnLyo.AutoSize = True
        Me.ClsRec.Name = "ClsRec"
        Me.ClsRec.Text = "Reclassify"
        Me.ClsRec.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.ClsRec)
        Me.ClsDel.Name = "ClsDel"
        Me.ClsDel.Text = "Delete"
        Me.ClsDel.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.ClsDel)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 4)
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 3)
        '
        'SurLidarEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "SurLidarEdit"
        Me.Size = New System.Drawing.Size(260, 340)
        CType(Me.ClsNew, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LidFil As System.Windows.Forms.TextBox
    Friend WithEvents LidBrw As System.Windows.Forms.Button
    Friend WithEvents LidLod As System.Windows.Forms.Button
    Friend WithEvents LidInf As System.Windows.Forms.Label
    Friend WithEvents ClsLst As System.Windows.Forms.CheckedListBox
    Friend WithEvents ClsLbl As System.Windows.Forms.Label
    Friend WithEvents ClsNew As System.Windows.Forms.NumericUpDown
    Friend WithEvents BtnLyo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ClsRec As System.Windows.Forms.Button
    Friend WithEvents ClsDel As System.Windows.Forms.Button
End Class
