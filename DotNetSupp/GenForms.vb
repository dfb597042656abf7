Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices

Namespace DotNetSupp

    ''' <summary>WinForms helpers: the dark theme, list and progress helpers, dialog filters.</summary>
    Public Module GenForms

        ' The dark theme's colours; UseBlue takes the blue-grey variant of the host's dark theme.
        Public ReadOnly DarkBack As Color = Color.FromArgb(45, 45, 48)
        Public ReadOnly DarkBlueBack As Color = Color.FromArgb(59, 68, 83)
        Public ReadOnly DarkInput As Color = Color.FromArgb(30, 30, 30)
        Public ReadOnly DarkBlueInput As Color = Color.FromArgb(42, 49, 61)
        Public ReadOnly DarkFore As Color = Color.FromArgb(241, 241, 241)

        ''' <summary>Gives the control and every child the dark theme's colours (inputs a shade darker than panels).</summary>
        Public Sub SetDark(ByVal Ctl As Control, ByVal UseBlue As Boolean)
            If Ctl Is Nothing Then Return
            Dim BakCol As Color = If(UseBlue, DarkBlueBack, DarkBack)
            Dim InpCol As Color = If(UseBlue, DarkBlueInput, DarkInput)
            If TypeOf Ctl Is TextBoxBase OrElse TypeOf Ctl Is ListBox OrElse TypeOf Ctl Is ComboBox OrElse
               TypeOf Ctl Is ListView OrElse TypeOf Ctl Is TreeView OrElse TypeOf Ctl Is NumericUpDown Then
                Ctl.BackColor = InpCol
            ElseIf TypeOf Ctl Is DataGridView Then
                Dim Grd As DataGridView = DirectCast(Ctl, DataGridView)
                Grd.BackgroundColor = BakCol
                Grd.GridColor = Color.FromArgb(80, 80, 80)
                Grd.DefaultCellStyle.BackColor = InpCol
                Grd.DefaultCellStyle.ForeColor = DarkFore
                Grd.ColumnHeadersDefaultCellStyle.BackColor = BakCol
                Grd.ColumnHeadersDefaultCellStyle.ForeColor = DarkFore
                Grd.RowHeadersDefaultCellStyle.BackColor = BakCol
                Grd.RowHeadersDefaultCellStyle.ForeColor = DarkFore
                Grd.EnableHeadersVisualStyles = False
                Ctl.BackColor = BakCol
            Else
                Ctl.BackColor = BakCol
            End If
            Ctl.ForeColor = DarkFore
            If TypeOf Ctl Is ButtonBase Then
                Dim Btn As ButtonBase = DirectCast(Ctl, ButtonBase)
                Btn.FlatStyle = FlatStyle.Flat
                Btn.FlatAppearance.BorderColor = Color.FromArgb(100, 100, 100)
            End If
            For Each Chd As Control In Ctl.Controls
                SetDark(Chd, UseBlue)
            Next
        End Sub

        ''' <summary>Adds the text to the combo box when it is not listed yet.</summary>
        Public Sub CheckAdd(ByVal Cbo As ComboBox, ByVal Str As String)
            If Cbo Is Nothing Then Return
            For Each Itm As Object In Cbo.Items
                If String.Equals(Convert.ToString(Itm), Str, StringComparison.OrdinalIgnoreCase) Then Return
            Next
            Cbo.Items.Add(Str)
        End Sub

        ''' <summary>Sets the bar's value, kept within its range, and lets the form repaint.</summary>
        Public Sub SetValue(ByVal Bar As ProgressBar, ByVal Val As Integer)
            If Bar Is Nothing Then Return
            Bar.Value = Math.Max(Bar.Minimum, Math.Min(Bar.Maximum, Val))
            Application.DoEvents()
        End Sub

        ''' <summary>The dialog's chosen filter as "Description|Pattern" (FilterIndex is 1-based), or "".</summary>
        Public Function FilterString(ByVal Dlg As FileDialog) As String
            If Dlg Is Nothing OrElse String.IsNullOrEmpty(Dlg.Filter) Then Return ""
            Dim Parts() As String = Dlg.Filter.Split("|"c)
            Dim Idx As Integer = Math.Max(1, Dlg.FilterIndex) - 1
            If Idx * 2 + 1 >= Parts.Length Then Return ""
            Return Parts(Idx * 2) & "|" & Parts(Idx * 2 + 1)
        End Function

        ''' <summary>The texts of the checked items.</summary>
        Public Function CheckedStrings(ByVal Lst As CheckedListBox) As List(Of String)
            Dim RetLst As New List(Of String)
            If Lst Is Nothing Then Return RetLst
            For Each Itm As Object In Lst.CheckedItems
                RetLst.Add(Lst.GetItemText(Itm))
            Next
            Return RetLst
        End Function

    End Module

    ''' <summary>A tab control (the project's forms place it like a plain TabControl).</summary>
    Public Class TabControlX
        Inherits TabControl
    End Class

    ''' <summary>Tree view helpers.</summary>
    Public Module TreeViewExt

        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
        Private Structure TVITEM
            Public mask As Integer
            Public hItem As IntPtr
            Public state As Integer
            Public stateMask As Integer
            Public lpszText As IntPtr
            Public cchTextMax As Integer
            Public iImage As Integer
            Public iSelectedImage As Integer
            Public cChildren As Integer
            Public lParam As IntPtr
        End Structure

        <DllImport("user32.dll", CharSet:=CharSet.Auto)>
        Private Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByRef lParam As TVITEM) As IntPtr
        End Function

        ''' <summary>
        ''' Hides the node's check box (Win32 TVM_SETITEM with state image 0). Where there is no Win32 tree view
        ''' (Mono), the node is left unchecked instead.
        ''' </summary>
        Public Sub HideCheckBox(ByVal Nod As TreeNode)
            If Nod Is Nothing Then Return
            Nod.Checked = False
            If Environment.OSVersion.Platform <> PlatformID.Win32NT OrElse Nod.TreeView Is Nothing OrElse Not Nod.TreeView.IsHandleCreated Then Return
            Dim Itm As New TVITEM With {.hItem = Nod.Handle, .mask = &H8, .stateMask = &HF000, .state = 0}
            SendMessage(Nod.TreeView.Handle, &H1100 + 63, IntPtr.Zero, Itm)
        End Sub

    End Module

    ''' <summary>
    ''' The list picker: a description label and text (DesLbl, DesTxt) above a list (LstBox), with OK and Cancel.
    ''' A double click on an item picks it.
    ''' </summary>
    Public Class GenSelectCls
        Inherits Form

        Public WithEvents DesLbl As Label
        Public WithEvents DesTxt As TextBox
        Public WithEvents LstBox As ListBox
        Public WithEvents OkBtn As Button
        Public WithEvents CanBtn As Button

        Public Sub New()
            DesLbl = New Label With {.Name = "DesLbl", .Text = "Description:", .AutoSize = True, .Location = New Point(9, 12)}
            DesTxt = New TextBox With {.Name = "DesTxt", .Location = New Point(90, 9), .Size = New Size(190, 20), .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right}
            LstBox = New ListBox With {.Name = "LstBox", .Location = New Point(9, 36), .Size = New Size(271, 250), .IntegralHeight = False,
                                       .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
            OkBtn = New Button With {.Name = "OkBtn", .Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(124, 294), .Size = New Size(75, 23), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
            CanBtn = New Button With {.Name = "CanBtn", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(205, 294), .Size = New Size(75, 23), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
            Me.SuspendLayout()
            Me.ClientSize = New Size(289, 326)
            Me.Controls.AddRange({DesLbl, DesTxt, LstBox, OkBtn, CanBtn})
            Me.AcceptButton = OkBtn
            Me.CancelButton = CanBtn
            Me.FormBorderStyle = FormBorderStyle.SizableToolWindow
            Me.StartPosition = FormStartPosition.Manual
            Me.ShowInTaskbar = False
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.Text = "Select"
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Private Sub LstBox_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles LstBox.DoubleClick
            If LstBox.SelectedItem IsNot Nothing Then
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        End Sub

    End Class

End Namespace
