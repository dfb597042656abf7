<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImgWmsBuild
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.WmsSrv = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.WmsLay = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.WmsFmt = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.WmsWid = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.WmsHgt = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.WinMin = New System.Windows.Forms.TextBox()
        Me.WinPik = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.WinMax = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ImgFil = New System.Windows.Forms.TextBox()
        Me.FilSel = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.WmsLyr = New System.Windows.Forms.ComboBox()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        '
        'PrmLyo
        '
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.ColumnCount = 3
        Me.PrmLyo.RowCount = 9
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label1.AutoSize = True
        Me.Label1.Text = "WMS Server:"
        '
        'WmsSrv
        '
        Me.WmsSrv.Name = "WmsSrv"
        Me.WmsSrv.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label2.AutoSize = True
        Me.Label2.Text = "Layers:"
        '
        'WmsLay
        '
        Me.WmsLay.Name = "WmsLay"
        Me.WmsLay.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'Label3
        '
        Me.Label3.Name = "Label3"
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label3.AutoSize = True
        Me.Label3.Text = "Format:"
        '
        'WmsFmt
        '
        Me.WmsFmt.Name = "WmsFmt"
        Me.WmsFmt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WmsFmt.Items.AddRange(New Object() {"image/png", "image/jpeg"})
        '
        'Label4
        '
        Me.Label4.Name = "Label4"
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label4.AutoSize = True
        Me.Label4.Text = "Width (px):"
        '
        'WmsWid
        '
        Me.WmsWid.Name = "WmsWid"
        Me.WmsWid.Minimum = 16
        Me.WmsWid.Maximum = 8192
        Me.WmsWid.Value = 1024
        '
        'Label5
        '
        Me.Label5.Name = "Label5"
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label5.AutoSize = True
        Me.Label5.Text = "Height (px):"
        '
        'WmsHgt
        '
        Me.WmsHgt.Name = "WmsHgt"
        Me.WmsHgt.Minimum = 16
        Me.WmsHgt.Maximum = 8192
        Me.WmsHgt.Value = 1024
        '
        'Label6
        '
        Me.Label6.Name = "Label6"
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label6.AutoSize = True
        Me.Label6.Text = "Lower Left:"
        '
        'WinMin
        '
        Me.WinMin.Name = "WinMin"
        Me.WinMin.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'WinPik
        '
        Me.WinPik.Name = "WinPik"
        Me.WinPik.Text = "..."
        Me.WinPik.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'Label7
        '
        Me.Label7.Name = "Label7"
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label7.AutoSize = True
        Me.Label7.Text = "Upper Right:"
        '
        'WinMax
        '
        Me.WinMax.Name = "WinMax"
        Me.WinMax.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'Label8
        '
        Me.Label8.Name = "Label8"
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label8.AutoSize = True
        Me.Label8.Text = "Image File:"
        '
        'ImgFil
        '
        Me.ImgFil.Name = "ImgFil"
        Me.ImgFil.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'FilSel
        '
        Me.FilSel.Name = "FilSel"
        Me.FilSel.Text = "..."
        Me.FilSel.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'Label9
        '
        Me.Label9.Name = "Label9"
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label9.AutoSize = True
        Me.Label9.Text = "Layer:"
        '
        'WmsLyr
        '
        Me.WmsLyr.Name = "WmsLyr"
        Me.WmsLyr.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'BtnLyo
        '
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        '
        'Accept
        '
        Me.Accept.Name = "Accept"
        Me.Accept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Accept.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Text = "Cancel"
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'ShoHlp
        '
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.Text = "Help"
        Me.Controls.Add(Me.FrmLyo)
        Me.FrmLyo.Controls.Add(Me.PrmLyo, 0, 0)
        Me.PrmLyo.Controls.Add(Me.Label1, 0, 0)
        Me.PrmLyo.Controls.Add(Me.WmsSrv, 1, 0)
        Me.PrmLyo.Controls.Add(Me.Label2, 0, 1)
        Me.PrmLyo.Controls.Add(Me.WmsLay, 1, 1)
        Me.PrmLyo.Controls.Add(Me.Label3, 0, 2)
        Me.PrmLyo.Controls.Add(Me.WmsFmt, 1, 2)
        Me.PrmLyo.Controls.Add(Me.Label4, 0, 3)
        Me.PrmLyo.Controls.Add(Me.WmsWid, 1, 3)
        Me.PrmLyo.Controls.Add(Me.Label5, 0, 4)
        Me.PrmLyo.Controls.Add(Me.WmsHgt, 1, 4)
        Me.PrmLyo.Controls.Add(Me.Label6, 0, 5)
        Me.PrmLyo.Controls.Add(Me.WinMin, 1, 5)
        Me.PrmLyo.Controls.Add(Me.WinPik, 2, 5)
        Me.PrmLyo.Controls.Add(Me.Label7, 0, 6)
        Me.PrmLyo.Controls.Add(Me.WinMax, 1, 6)
        Me.PrmLyo.Controls.Add(Me.Label8, 0, 7)
        Me.PrmLyo.Controls.Add(Me.ImgFil, 1, 7)
        Me.PrmLyo.Controls.Add(Me.FilSel, 2, 7)
        Me.PrmLyo.Controls.Add(Me.Label9, 0, 8)
        Me.PrmLyo.Controls.Add(Me.WmsLyr, 1, 8)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        '
        'ImgWmsBuild
        '
        Me.AcceptButton = Me.Accept
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(420, 320)
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WMS Image"
        Me.Name = "ImgWmsBuild"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents WmsSrv As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents WmsLay As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents WmsFmt As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents WmsWid As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents WmsHgt As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents WinMin As System.Windows.Forms.TextBox
    Friend WithEvents WinPik As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents WinMax As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ImgFil As System.Windows.Forms.TextBox
    Friend WithEvents FilSel As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents WmsLyr As System.Windows.Forms.ComboBox
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
End Class
