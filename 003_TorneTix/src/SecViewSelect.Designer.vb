<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SecViewSelect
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
        Me.VueLst = New System.Windows.Forms.ListBox()
        Me.VueDat = New System.Windows.Forms.Label()
        Me.BtnLyo = New System.Windows.Forms.FlowLayoutPanel()
        Me.VueNxt = New System.Windows.Forms.Button()
        Me.VuePrv = New System.Windows.Forms.Button()
        Me.VueRef = New System.Windows.Forms.Button()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 0.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        '
        'VueLst
        '
        Me.VueLst.Name = "VueLst"
        Me.VueLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VueLst.Height = 220
        Me.FrmLyo.Controls.Add(Me.VueLst, 0, 0)
        Me.FrmLyo.SetColumnSpan(Me.VueLst, 2)
        '
        'VueDat
        '
        Me.VueDat.Name = "VueDat"
        Me.VueDat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Controls.Add(Me.VueDat, 0, 1)
        Me.FrmLyo.SetColumnSpan(Me.VueDat, 2)
        '
        'BtnLyo
        '
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnLyo.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.BtnLyo.AutoSize = True
        Me.VueNxt.Name = "VueNxt"
        Me.VueNxt.Text = "Next"
        Me.VueNxt.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.VueNxt)
        Me.VuePrv.Name = "VuePrv"
        Me.VuePrv.Text = "Previous"
        Me.VuePrv.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.VuePrv)
        Me.VueRef.Name = "VueRef"
        Me.VueRef.Text = "Refresh"
        Me.VueRef.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.VueRef)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 2)
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        '
        'SecViewSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "SecViewSelect"
        Me.Size = New System.Drawing.Size(300, 320)
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents VueLst As System.Windows.Forms.ListBox
    Friend WithEvents VueDat As System.Windows.Forms.Label
    Friend WithEvents BtnLyo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents VueNxt As System.Windows.Forms.Button
    Friend WithEvents VuePrv As System.Windows.Forms.Button
    Friend WithEvents VueRef As System.Windows.Forms.Button
End Class
