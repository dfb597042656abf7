' Stand-in's own: runs the host's dialogs as real WinForms windows that a test or a script drives, so nothing waits for a click.
Imports System.Reflection
Imports System.Windows.Forms

Namespace Autodesk.StandIn

    ''' <summary>
    ''' Modal dialogs (Application.ShowModalDialog) take the next handler queued with OnNextDialog: it runs once the dialog is
    ''' shown, inside its modal loop, and may set controls and PerformClick; a dialog still open afterwards is closed (Cancel).
    ''' A dialog with no handler queued is closed at once with Cancel. A window the program shows modally itself (its own
    ''' Form.ShowDialog, Visual Basic's InputBox) takes the next handler queued the same way, else Cancel (FormDriver.ModalWindows.vb).
    ''' Message boxes (MsgBox, MessageBox.Show) are answered by a WinForms timer with the next answer queued by
    ''' AnswerNextMessageBox, else with their first button; each is echoed.
    ''' </summary>
    Partial Public NotInheritable Class FormDriver

        Private Shared ReadOnly Scripts As New Queue(Of Action(Of Form))
        Private Shared ReadOnly Answers As New Queue(Of DialogResult)
        Private Shared Watcher As Timer

        ''' <summary>Queues what to do with the next modal dialog the program shows.</summary>
        Public Shared Sub OnNextDialog(ByVal Handler As Action(Of Form))
            Scripts.Enqueue(Handler)
        End Sub

        ''' <summary>Queues the answer to the next message box.</summary>
        Public Shared Sub AnswerNextMessageBox(ByVal Answer As DialogResult)
            Answers.Enqueue(Answer)
        End Sub

        ''' <summary>Forgets what was queued and not used (a test starts clean).</summary>
        Public Shared Sub Clear()
            Scripts.Clear()
            Answers.Clear()
        End Sub

        ''' <summary>Shows a form modally, runs the handler on it once shown, then closes it if the handler did not. Returns its DialogResult.</summary>
        Public Shared Function Drive(Of T As Form)(ByVal Form As T, ByVal Handler As Action(Of T)) As DialogResult
            Return Run(Form, Nothing, Sub(F As Form) Handler(CType(F, T)))
        End Function

        ''' <summary>Starts the message-box watcher on the calling (user-interface) thread.</summary>
        Public Shared Sub Install()
            If Watcher IsNot Nothing Then Return
            Watcher = New Timer With {.Interval = 50}
            AddHandler Watcher.Tick, AddressOf AnswerMessageBoxes
            Watcher.Start()
        End Sub

        Friend Shared Function ShowModal(ByVal Form As Form, ByVal Owner As IWin32Window) As DialogResult
            Return Run(Form, Owner, If(Scripts.Count > 0, Scripts.Dequeue(), Nothing))
        End Function

        Friend Shared Sub ShowModeless(ByVal Form As Form, ByVal Owner As IWin32Window)
            Install()
            If Owner Is Nothing Then Form.Show() Else Form.Show(Owner)
            HostIO.Write("[Dialog] " & Form.Text & " shown" & vbLf)
        End Sub

        Private Shared Function Run(ByVal Form As Form, ByVal Owner As IWin32Window, ByVal Handler As Action(Of Form)) As DialogResult
            Install()
            Dim Failure As System.Exception = Nothing
            ' Shown is raised once in a form's life; a timer on this thread runs the handler each time the form is up in its modal loop.
            Dim Starter As New Timer With {.Interval = 20}
            ' The handler waits for the form's own Shown handlers (which may fill controls or show a message box) to finish.
            Dim WasShown As Boolean = False
            Dim OnShown As EventHandler = Sub(S As Object, E As EventArgs) WasShown = True
            AddHandler Form.Shown, OnShown
            AddHandler Starter.Tick, Sub(S As Object, E As EventArgs)
                                         If Not WasShown OrElse Not Form.Visible OrElse Not Form.IsHandleCreated Then Return
                                         Starter.Stop()
                                         Try
                                             If Handler Is Nothing Then
                                                 HostIO.Write("[Dialog] " & Form.Text & ": nothing scripted, closed" & vbLf)
                                             Else
                                                 Handler(Form)
                                             End If
                                         Catch Ex As System.Exception
                                             Failure = Ex
                                         Finally
                                             If Form.Visible AndAlso Form.DialogResult = DialogResult.None Then Form.DialogResult = DialogResult.Cancel
                                         End Try
                                     End Sub
            Dim Res As DialogResult
            Form.DialogResult = DialogResult.None
            Starter.Start()
            Driven.Add(Form)
            Try
                Res = If(Owner Is Nothing, Form.ShowDialog(), Form.ShowDialog(Owner))
            Finally
                Driven.Remove(Form)
                Starter.Stop()
                Starter.Dispose()
                RemoveHandler Form.Shown, OnShown
            End Try
            If Failure IsNot Nothing Then Throw New InvalidOperationException("The dialog's script failed: " & Failure.Message, Failure)
            HostIO.Write("[Dialog] " & Form.Text & " -> " & Res.ToString() & vbLf)
            Return Res
        End Function

        Private Shared Sub AnswerMessageBoxes(ByVal Sender As Object, ByVal E As EventArgs)
            AnswerFileDialogs()
            AnswerOwnDialogs()
            For Each F As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If Not F.GetType().Name.Contains("MessageBox") OrElse Not F.Visible OrElse F.DialogResult <> DialogResult.None Then Continue For
                Dim Answer As DialogResult = If(Answers.Count > 0, Answers.Dequeue(), FirstButton(F))
                HostIO.Write("[MsgBox] " & F.Text & ": " & Field(F, "msgbox_text") & " -> " & Answer.ToString() & vbLf)
                F.DialogResult = Answer
            Next
        End Sub

        Private Shared Function Field(ByVal F As Form, ByVal Name As String) As String
            Dim Fi As FieldInfo = F.GetType().GetField(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            Return If(Fi Is Nothing, "", Convert.ToString(Fi.GetValue(F)))
        End Function

        ''' <summary>The first button of the box, as a user pressing Enter on it would answer.</summary>
        Private Shared Function FirstButton(ByVal F As Form) As DialogResult
            Select Case Field(F, "msgbox_buttons")
                Case "OKCancel", "OK" : Return DialogResult.OK
                Case "YesNo", "YesNoCancel" : Return DialogResult.Yes
                Case "RetryCancel" : Return DialogResult.Retry
                Case "AbortRetryIgnore" : Return DialogResult.Abort
                Case Else : Return DialogResult.OK
            End Select
        End Function

    End Class

End Namespace
