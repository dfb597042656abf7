<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AppAbout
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
    Friend WithEvents PicBox As System.Windows.Forms.PictureBox
    Friend WithEvents PrdNam As System.Windows.Forms.Label
    Friend WithEvents PrdVer As System.Windows.Forms.Label
    Friend WithEvents ComNam As System.Windows.Forms.Label
    Friend WithEvents CpyNot As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AppAbout))
        Me.PicBox = New System.Windows.Forms.PictureBox()
        Me.PrdNam = New System.Windows.Forms.Label()
        Me.PrdVer = New System.Windows.Forms.Label()
        Me.CpyNot = New System.Windows.Forms.Label()
        Me.ComNam = New System.Windows.Forms.Label()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.AsmNam = New System.Windows.Forms.Label()
        Me.ModLst = New System.Windows.Forms.CheckedListBox()
        Me.ModLic = New System.Windows.Forms.Button()
        Me.FilDat = New System.Windows.Forms.Label()
        Me.ImgLst = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PriMac = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CpyMac = New System.Windows.Forms.Button()
        Me.TooTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'PicBox
        '
        Me.PicBox.BackColor = System.Drawing.Color.White
        Me.PicBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.PicBox.Location = New System.Drawing.Point(3, 3)
        Me.PicBox.Name = "PicBox"
        Me.FrmLyo.SetRowSpan(Me.PicBox, 7)
        Me.PicBox.Size = New System.Drawing.Size(127, 128)
        Me.PicBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        '
        'PrdNam
        '
        Me.PrdNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrdNam.AutoSize = True
        Me.PrdNam.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrdNam.Location = New System.Drawing.Point(201, 2)
        Me.PrdNam.Margin = New System.Windows.Forms.Padding(2)
        Me.PrdNam.Name = "PrdNam"
        Me.PrdNam.Size = New System.Drawing.Size(104, 15)
        Me.PrdNam.Text = "Product Name"
        Me.PrdNam.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PrdVer
        '
        Me.PrdVer.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrdVer.AutoSize = True
        Me.PrdVer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PrdVer.Location = New System.Drawing.Point(201, 40)
        Me.PrdVer.Margin = New System.Windows.Forms.Padding(2)
        Me.PrdVer.Name = "PrdVer"
        Me.PrdVer.Size = New System.Drawing.Size(104, 15)
        Me.PrdVer.Text = "Version"
        Me.PrdVer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CpyNot
        '
        Me.CpyNot.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CpyNot.AutoSize = True
        Me.CpyNot.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CpyNot.Location = New System.Drawing.Point(201, 78)
        Me.CpyNot.Margin = New System.Windows.Forms.Padding(2)
        Me.CpyNot.Name = "CpyNot"
        Me.CpyNot.Size = New System.Drawing.Size(104, 15)
        Me.CpyNot.Text = "Copyright"
        Me.CpyNot.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComNam
        '
        Me.ComNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComNam.AutoSize = True
        Me.ComNam.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ComNam.Location = New System.Drawing.Point(201, 97)
        Me.ComNam.Margin = New System.Windows.Forms.Padding(2)
        Me.ComNam.Name = "ComNam"
        Me.ComNam.Size = New System.Drawing.Size(104, 15)
        Me.ComNam.Text = "Company Name"
        Me.ComNam.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.ColumnCount = 4
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.Controls.Add(Me.Label3, 1, 0)
        Me.FrmLyo.Controls.Add(Me.ModLst, 2, 6)
        Me.FrmLyo.Controls.Add(Me.PicBox, 0, 0)
        Me.FrmLyo.Controls.Add(Me.ModLic, 1, 8)
        Me.FrmLyo.Controls.Add(Me.Label1, 1, 7)
        Me.FrmLyo.Controls.Add(Me.PriMac, 2, 7)
        Me.FrmLyo.Controls.Add(Me.Label2, 1, 6)
        Me.FrmLyo.Controls.Add(Me.CpyMac, 3, 7)
        Me.FrmLyo.Controls.Add(Me.ComNam, 2, 5)
        Me.FrmLyo.Controls.Add(Me.CpyNot, 2, 4)
        Me.FrmLyo.Controls.Add(Me.FilDat, 2, 3)
        Me.FrmLyo.Controls.Add(Me.PrdVer, 2, 2)
        Me.FrmLyo.Controls.Add(Me.AsmNam, 2, 1)
        Me.FrmLyo.Controls.Add(Me.PrdNam, 2, 0)
        Me.FrmLyo.Controls.Add(Me.Label4, 1, 1)
        Me.FrmLyo.Controls.Add(Me.Label5, 1, 2)
        Me.FrmLyo.Controls.Add(Me.Label6, 1, 3)
        Me.FrmLyo.Controls.Add(Me.Label7, 1, 4)
        Me.FrmLyo.Controls.Add(Me.Label8, 1, 5)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(6, 6)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 9
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(332, 325)
        '
        'AsmNam
        '
        Me.AsmNam.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AsmNam.AutoSize = True
        Me.AsmNam.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.AsmNam.Location = New System.Drawing.Point(201, 21)
        Me.AsmNam.Margin = New System.Windows.Forms.Padding(2)
        Me.AsmNam.Name = "AsmNam"
        Me.AsmNam.Size = New System.Drawing.Size(104, 15)
        Me.AsmNam.Text = "Assembly Name"
        Me.AsmNam.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ModLst
        '
        Me.ModLst.BackColor = System.Drawing.SystemColors.Window
        Me.ModLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ModLst.FormattingEnabled = True
        Me.ModLst.Location = New System.Drawing.Point(202, 117)
        Me.ModLst.Name = "ModLst"
        Me.ModLst.Size = New System.Drawing.Size(102, 158)
        '
        'ModLic
        '
        Me.ModLic.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ModLic.AutoSize = True
        Me.FrmLyo.SetColumnSpan(Me.ModLic, 2)
        Me.ModLic.Location = New System.Drawing.Point(134, 300)
        Me.ModLic.Margin = New System.Windows.Forms.Padding(1)
        Me.ModLic.Name = "ModLic"
        Me.ModLic.Size = New System.Drawing.Size(172, 24)
        Me.ModLic.Text = "Enter License Code"
        '
        'FilDat
        '
        Me.FilDat.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilDat.AutoSize = True
        Me.FilDat.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.FilDat.Location = New System.Drawing.Point(201, 59)
        Me.FilDat.Margin = New System.Windows.Forms.Padding(2)
        Me.FilDat.Name = "FilDat"
        Me.FilDat.Size = New System.Drawing.Size(104, 15)
        Me.FilDat.Text = "FileDate"
        Me.FilDat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImgLst
        '
        Me.ImgLst.ImageStream = CType(resources.GetObject("ImgLst.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgLst.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgLst.Images.SetKeyName(0, "logo-db")
        Me.ImgLst.Images.SetKeyName(1, "logo-wb")
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(135, 282)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 13)
        Me.Label1.Text = "MachineID:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PriMac
        '
        Me.PriMac.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PriMac.AutoSize = True
        Me.PriMac.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PriMac.Location = New System.Drawing.Point(201, 281)
        Me.PriMac.Margin = New System.Windows.Forms.Padding(2)
        Me.PriMac.Name = "PriMac"
        Me.PriMac.Size = New System.Drawing.Size(104, 15)
        Me.PriMac.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(147, 120)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 6, 2, 2)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.Text = "Modules:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CpyMac
        '
        Me.CpyMac.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CpyMac.Location = New System.Drawing.Point(307, 278)
        Me.CpyMac.Margin = New System.Windows.Forms.Padding(0)
        Me.CpyMac.Name = "CpyMac"
        Me.CpyMac.Size = New System.Drawing.Size(25, 21)
        Me.CpyMac.Tag = ""
        Me.CpyMac.Text = "C"
        Me.TooTip.SetToolTip(Me.CpyMac, "Copy to Clipboard")
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(150, 3)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(47, 13)
        Me.Label3.Text = "Product:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(143, 22)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.Text = "Assembly:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(152, 41)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(45, 13)
        Me.Label5.Text = "Version:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(136, 60)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 13)
        Me.Label6.Text = "Date/Time:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(143, 79)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(54, 13)
        Me.Label7.Text = "Copyright:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(143, 98)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(54, 13)
        Me.Label8.Text = "Company:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AppAbout
        '
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(344, 337)
        Me.Controls.Add(Me.FrmLyo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AppAbout"
        Me.Padding = New System.Windows.Forms.Padding(6)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ModLic As Button
    Friend WithEvents ModLst As CheckedListBox
    Friend WithEvents AsmNam As Label
    Friend WithEvents FilDat As Label
    Friend WithEvents ImgLst As ImageList
    Friend WithEvents Label1 As Label
    Friend WithEvents PriMac As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents CpyMac As Button
    Friend WithEvents TooTip As ToolTip
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
End Class
