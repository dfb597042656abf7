<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AliPntAdd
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
        Me.AliLst = New System.Windows.Forms.ComboBox()
        Me.AliLstLbl = New System.Windows.Forms.Label()
        Me.StaVal = New System.Windows.Forms.TextBox()
        Me.StaValLbl = New System.Windows.Forms.Label()
        Me.OfsVal = New System.Windows.Forms.TextBox()
        Me.OfsValLbl = New System.Windows.Forms.Label()
        Me.ElvVal = New System.Windows.Forms.TextBox()
        Me.ElvValLbl = New System.Windows.Forms.Label()
        Me.PntNum = New System.Windows.Forms.TextBox()
        Me.PntNumLbl = New System.Windows.Forms.Label()
        Me.PntDes = New System.Windows.Forms.TextBox()
        Me.PntDesLbl = New System.Windows.Forms.Label()
        Me.PntGrd = New System.Windows.Forms.DataGridView()
        Me.PntGrdLbl = New System.Windows.Forms.Label()
        Me.BtnLyo = New System.Windows.Forms.FlowLayoutPanel()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.PntAdd = New System.Windows.Forms.Button()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 8
        '
        'AliLst
        '
        Me.AliLst.Name = "AliLst"
        Me.AliLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AliLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AliLstLbl.Name = "AliLstLbl"
        Me.AliLstLbl.Text = "Alignment"
        Me.AliLstLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AliLstLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.AliLstLbl, 0, 0)
        Me.FrmLyo.Controls.Add(Me.AliLst, 1, 0)
        '
        'StaVal
        '
        Me.StaVal.Name = "StaVal"
        Me.StaVal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StaVal.Text = "0.0"
        Me.StaValLbl.Name = "StaValLbl"
        Me.StaValLbl.Text = "Station"
        Me.StaValLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StaValLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.StaValLbl, 0, 1)
        Me.FrmLyo.Controls.Add(Me.StaVal, 1, 1)
        '
        'OfsVal
        '
        Me.OfsVal.Name = "OfsVal"
        Me.OfsVal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OfsVal.Text = "0.0"
        Me.OfsValLbl.Name = "OfsValLbl"
        Me.OfsValLbl.Text = "Offset"
        Me.OfsValLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OfsValLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.OfsValLbl, 0, 2)
        Me.FrmLyo.Controls.Add(Me.OfsVal, 1, 2)
        '
        'ElvVal
        '
        Me.ElvVal.Name = "ElvVal"
        Me.ElvVal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ElvVal.Text = "0.0"
        Me.ElvValLbl.Name = "ElvValLbl"
        Me.ElvValLbl.Text = "Elevation"
        Me.ElvValLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ElvValLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.ElvValLbl, 0, 3)
        Me.FrmLyo.Controls.Add(Me.ElvVal, 1, 3)
        '
        'PntNum
        '
        Me.PntNum.Name = "PntNum"
        Me.PntNum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PntNum.Text = "<Auto>"
        Me.PntNumLbl.Name = "PntNumLbl"
        Me.PntNumLbl.Text = "Point Number"
        Me.PntNumLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PntNumLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.PntNumLbl, 0, 4)
        Me.FrmLyo.Controls.Add(Me.PntNum, 1, 4)
        '
        'PntDes
        '
        Me.PntDes.Name = "PntDes"
        Me.PntDes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PntDesLbl.Name = "PntDesLbl"
        Me.PntDesLbl.Text = "Description"
        Me.PntDesLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PntDesLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.PntDesLbl, 0, 5)
        Me.FrmLyo.Controls.Add(Me.PntDes, 1, 5)
        '
        'PntGrd
        '
        Me.PntGrd.Name = "PntGrd"
        Me.PntGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PntGrd.AllowUserToAddRows = False
        Me.PntGrd.ReadOnly = True
        Me.PntGrd.Height = 180
        Me.PntGrdLbl.Name = "PntGrdLbl"
        Me.PntGrdLbl.Text = "Points Added"
        Me.PntGrdLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PntGrdLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FrmLyo.Controls.Add(Me.PntGrdLbl, 0, 6)
        Me.FrmLyo.Controls.Add(Me.PntGrd, 1, 6)
        '
        'BtnLyo
        '
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnLyo.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.BtnLyo.AutoSize = True
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Text = "Close"
        Me.Cancel.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.Cancel)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.ShoHlp)
        Me.PntAdd.Name = "PntAdd"
        Me.PntAdd.Text = "Add Point"
        Me.PntAdd.UseVisualStyleBackColor = True
        Me.BtnLyo.Controls.Add(Me.PntAdd)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 7)
        Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 2)
        '
        'AliPntAdd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FrmLyo)
        Me.Name = "AliPntAdd"
        Me.ClientSize = New System.Drawing.Size(420, 440)
        Me.CancelButton = Me.Cancel
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Alignment Points Add"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents AliLst As System.Windows.Forms.ComboBox
    Friend WithEvents AliLstLbl As System.Windows.Forms.Label
    Friend WithEvents StaVal As System.Windows.Forms.TextBox
    Friend WithEvents StaValLbl As System.Windows.Forms.Label
    Friend WithEvents OfsVal As System.Windows.Forms.TextBox
    Friend WithEvents OfsValLbl As System.Windows.Forms.Label
    Friend WithEvents ElvVal As System.Windows.Forms.TextBox
    Friend WithEvents ElvValLbl As System.Windows.Forms.Label
    Friend WithEvents PntNum As System.Windows.Forms.TextBox
    Friend WithEvents PntNumLbl As System.Windows.Forms.Label
    Friend WithEvents PntDes As System.Windows.Forms.TextBox
    Friend WithEvents PntDesLbl As System.Windows.Forms.Label
    Friend WithEvents PntGrd As System.Windows.Forms.DataGridView
    Friend WithEvents PntGrdLbl As System.Windows.Forms.Label
    Friend WithEvents BtnLyo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents PntAdd As System.Windows.Forms.Button
End Class
