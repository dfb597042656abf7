' Stand-in's own: answers the open/save file dialogs the program shows (OpenFileDialog, SaveFileDialog), so nothing waits for a click.
Imports System.Reflection
Imports System.Windows.Forms

Namespace Autodesk.StandIn

    Partial Public NotInheritable Class FormDriver

        Private Shared ReadOnly FileAnswers As New Queue(Of String())

        ''' <summary>
        ''' Queues the file names the next file dialog returns (OK); no names queues a Cancel. A file dialog with nothing
        ''' queued is cancelled. Each answer is echoed.
        ''' </summary>
        Public Shared Sub AnswerNextFileDialog(ParamArray ByVal FileNames As String())
            FileAnswers.Enqueue(FileNames)
        End Sub

        ''' <summary>Forgets file answers queued and not used.</summary>
        Public Shared Sub ClearFileDialogs()
            FileAnswers.Clear()
        End Sub

        ''' <summary>The form of a common dialog is Mono's CommonDialog+DialogForm; its owner field is the dialog.</summary>
        Private Shared Sub AnswerFileDialogs()
            For Each F As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If Not F.Visible OrElse F.DialogResult <> DialogResult.None Then Continue For
                Dim Own As FieldInfo = GetType(CommonDialog).GetNestedType("DialogForm", BindingFlags.NonPublic)?.GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic)
                If Own Is Nothing OrElse Not Own.DeclaringType.IsInstanceOfType(F) Then Continue For
                Dim Dlg As FileDialog = TryCast(Own.GetValue(F), FileDialog)
                If Dlg Is Nothing Then Continue For
                Dim Names As String() = If(FileAnswers.Count > 0, FileAnswers.Dequeue(), New String() {})
                If Names.Length = 0 Then
                    HostIO.Write("[FileDialog] " & Dlg.Title & " -> Cancel" & vbLf)
                    F.DialogResult = DialogResult.Cancel
                Else
                    ' typed into the file name box (quoted when several) and the Open/Save button pressed, as a user would
                    Dim Box As ComboBox = CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Dlg), ComboBox)
                    Box.Text = If(Names.Length = 1, Names(0), String.Join(" ", Names.Select(Function(N) """" & N & """")))
                    HostIO.Write("[FileDialog] " & Dlg.Title & " -> " & String.Join("; ", Names) & vbLf)
                    CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Dlg), Button).PerformClick()
                End If
            Next
        End Sub

    End Class

End Namespace
