' Stand-in's own: answers the modal windows the program shows itself (its own Form.ShowDialog, Visual Basic's InputBox, a folder browser), so nothing waits for a click.
Imports System.Windows.Forms

Namespace Autodesk.StandIn

    Partial Public NotInheritable Class FormDriver

        ''' <summary>The dialogs Run shows (their handler is run there).</summary>
        Private Shared ReadOnly Driven As New HashSet(Of Form)
        ''' <summary>The program's own modal windows now up, with the number of watcher ticks each has been seen on top.</summary>
        Private Shared ReadOnly Sighted As New Dictionary(Of Form, Integer)

        ''' <summary>
        ''' The topmost modal window, when the program showed it itself (not through ShowModalDialog, not a message box or common
        ''' dialog), takes the next handler queued with OnNextDialog, else Cancel, as a dialog of ShowModalDialog does; each is
        ''' echoed. It is answered on the tick after it is first seen on top (its own Shown handlers have run), from its own loop.
        ''' </summary>
        Private Shared Sub AnswerOwnDialogs()
            Dim Up As List(Of Form) = Application.OpenForms.Cast(Of Form)().Where(Function(F) F.Visible AndAlso F.Modal).ToList()
            For Each F As Form In Sighted.Keys.Where(Function(K) Not Up.Contains(K)).ToList()
                Sighted.Remove(F)
            Next
            Dim Top As Form = Up.LastOrDefault()
            If Top Is Nothing OrElse Driven.Contains(Top) OrElse Top.DialogResult <> DialogResult.None OrElse Top.GetType().Name.Contains("MessageBox") OrElse IsFileDialog(Top) Then Return
            Sighted(Top) = If(Sighted.ContainsKey(Top), Sighted(Top), 0) + 1
            If Sighted(Top) <> 2 Then Return
            Dim Handler As Action(Of Form) = If(Scripts.Count > 0, Scripts.Dequeue(), Nothing)
            ' Run from the window's own message loop, so a window the handler opens is answered by this timer in turn.
            Top.BeginInvoke(New MethodInvoker(Sub()
                                                  Try
                                                      If Handler Is Nothing Then
                                                          HostIO.Write("[Dialog] " & Top.Text & ": nothing scripted, closed" & vbLf)
                                                      Else
                                                          Handler(Top)
                                                      End If
                                                  Catch Ex As System.Exception
                                                      HostIO.Write("[Dialog] " & Top.Text & ": the script failed: " & Ex.Message & vbLf)
                                                  Finally
                                                      If Top.Visible AndAlso Top.DialogResult = DialogResult.None Then Top.DialogResult = DialogResult.Cancel
                                                  End Try
                                                  HostIO.Write("[Dialog] " & Top.Text & " -> " & Top.DialogResult.ToString() & vbLf)
                                              End Sub))
        End Sub

        ''' <summary>True for the window of a file or folder dialog (answered by AnswerFileDialogs).</summary>
        Private Shared Function IsFileDialog(ByVal F As Form) As Boolean
            Dim Common As CommonDialog = CommonDialogOf(F)
            Return TypeOf Common Is FileDialog OrElse TypeOf Common Is FolderBrowserDialog
        End Function

        ''' <summary>A folder browser takes the next file answer queued (its first name is the folder chosen: OK), else Cancel; echoed.</summary>
        Private Shared Sub AnswerFolderBrowser(ByVal F As Form, ByVal Dlg As FolderBrowserDialog)
            If FolderThreadRunning(Dlg) Then Return
            Dim Names As String() = If(FileAnswers.Count > 0, FileAnswers.Dequeue(), New String() {})
            If Names.Length > 0 Then Dlg.SelectedPath = Names(0)
            HostIO.Write("[FolderDialog] " & Dlg.Description & " -> " & If(Names.Length > 0, Names(0), "Cancel") & vbLf)
            F.DialogResult = If(Names.Length > 0, DialogResult.OK, DialogResult.Cancel)
        End Sub

    End Class

End Namespace
