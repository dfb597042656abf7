' Stand-in's own: answers the open/save file dialogs the program shows (OpenFileDialog, SaveFileDialog), so nothing waits for a click.
Imports System.Reflection
Imports System.Windows.Forms

Namespace Autodesk.StandIn

    Partial Public NotInheritable Class FormDriver

        Private Shared ReadOnly FileAnswers As New Queue(Of String())
        ''' <summary>The file dialog whose Open/Save button is being pressed (a box the press opened may be up), else Nothing.</summary>
        Private Shared Pressing As Form

        ''' <summary>
        ''' Queues the file names the next file dialog returns (OK); no names queues a Cancel. A file dialog with nothing
        ''' queued takes the next input line, as typed into its file name box (empty or end of input = Cancel). A name
        ''' the dialog must find (CheckFileExists) and can't is echoed as not found and cancels the dialog. Each answer
        ''' is echoed.
        ''' </summary>
        Public Shared Sub AnswerNextFileDialog(ParamArray ByVal FileNames As String())
            FileAnswers.Enqueue(FileNames)
        End Sub

        ''' <summary>Forgets file answers queued and not used.</summary>
        Public Shared Sub ClearFileDialogs()
            FileAnswers.Clear()
        End Sub

        ''' <summary>The common dialog whose window the form is (Mono's CommonDialog+DialogForm: its owner field), else Nothing.</summary>
        Private Shared Function CommonDialogOf(ByVal F As Form) As CommonDialog
            Dim Own As FieldInfo = GetType(CommonDialog).GetNestedType("DialogForm", BindingFlags.NonPublic)?.GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic)
            If Own Is Nothing OrElse Not Own.DeclaringType.IsInstanceOfType(F) Then Return Nothing
            Return TryCast(Own.GetValue(F), CommonDialog)
        End Function

        Private Shared Sub AnswerFileDialogs()
            For Each F As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If Not F.Visible OrElse F.DialogResult <> DialogResult.None OrElse F Is Pressing Then Continue For
                Dim Common As CommonDialog = CommonDialogOf(F)
                If TypeOf Common Is FolderBrowserDialog Then AnswerFolderBrowser(F, CType(Common, FolderBrowserDialog))
                Dim Dlg As FileDialog = TryCast(Common, FileDialog)
                If Dlg Is Nothing Then Continue For
                ' Mono fills the file list on a thread that ends with BeginInvoke on the dialog: answering before that thread
                ' is done lets it call into a closed dialog (an unhandled exception on that thread ends the process).
                If FolderThreadRunning(Dlg) Then Continue For
                Dim Typed As String = If(FileAnswers.Count > 0, Nothing, HostIO.Ask("[FileDialog] " & Dlg.Title & ": "))
                Dim Names As String() = If(FileAnswers.Count > 0, FileAnswers.Dequeue(), If(String.IsNullOrEmpty(Typed) OrElse Typed = "*Cancel*", New String() {}, {Typed}))
                Dim Gone As String = If(Names.Length = 0, Nothing, Missing(Dlg, Names))
                If Names.Length = 0 Then
                    HostIO.Write("[FileDialog] " & Dlg.Title & " -> Cancel" & vbLf)
                    F.DialogResult = DialogResult.Cancel
                ElseIf Gone IsNot Nothing Then
                    ' Mono's dialog would open its own "does not exist" box and stay open for another name: cancelled instead.
                    HostIO.Write("[FileDialog] " & Dlg.Title & ": " & Gone & " not found -> Cancel" & vbLf)
                    F.DialogResult = DialogResult.Cancel
                Else
                    ' typed into the file name box (quoted when several) and the Open/Save button pressed, as a user would
                    Dim Box As ComboBox = CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Dlg), ComboBox)
                    Box.Text = If(Names.Length = 1, Names(0), String.Join(" ", Names.Select(Function(N) """" & N & """")))
                    HostIO.Write("[FileDialog] " & Dlg.Title & " -> " & String.Join("; ", Names) & vbLf)
                    ' pressed from the dialog's own loop, not inside this tick: a box the press opens (Mono's "… already exists.
                    ' Do you want to overwrite it?" on a Save) is answered by this timer in turn, as any message box
                    Dim Btn As Button = CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Dlg), Button)
                    Pressing = F
                    F.BeginInvoke(New MethodInvoker(Sub()
                                                        Try
                                                            Btn.PerformClick()
                                                        Finally
                                                            Pressing = Nothing
                                                        End Try
                                                    End Sub))
                End If
            Next
        End Sub

        ''' <summary>
        ''' The first name the dialog's Open refuses as not found, else Nothing: as Mono's dialog takes it, a name not rooted
        ''' lies in the folder shown, and one with no extension gets the filter's extension of an existing file.
        ''' </summary>
        Private Shared Function Missing(ByVal Dlg As FileDialog, ByVal Names As String()) As String
            Const Flg As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
            If Not Dlg.CheckFileExists Then Return Nothing
            Dim View As Object = GetType(FileDialog).GetField("mwfFileView", Flg).GetValue(Dlg)
            Dim Folder As String = If(CStr(View.GetType().GetProperty("CurrentRealFolder", Flg).GetValue(View)), "")
            For Each N As String In Names
                Dim Full As String = IO.Path.Combine(Folder, N)
                If Dlg.AddExtension AndAlso IO.Path.GetExtension(Full).Length = 0 Then Full &= CStr(GetType(FileDialog).GetMethod("GetExtension", Flg).Invoke(Dlg, {Full}))
                If Not IO.File.Exists(Full) Then Return Full
            Next
            Return Nothing
        End Function

        ''' <summary>True while a folder-reading thread of the dialog (its own or its file list's or folder tree's) or the file list's thumbnail thread is still running.</summary>
        Private Shared Function FolderThreadRunning(ByVal Dlg As CommonDialog) As Boolean
            Const Flg As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
            Dim Vfs As New List(Of Object)
            Dim Typ As Type = If(TypeOf Dlg Is FileDialog, GetType(FileDialog), Dlg.GetType())
            Dim Own As Object = Typ.GetField("vfs", Flg)?.GetValue(Dlg)
            If Own IsNot Nothing Then Vfs.Add(Own)
            Dim View As Object = If(Typ.GetField("mwfFileView", Flg), Typ.GetField("folderBrowserTreeView", Flg))?.GetValue(Dlg)
            Dim ViewVfs As Object = View?.GetType().GetField("vfs", Flg)?.GetValue(View)
            If ViewVfs IsNot Nothing Then Vfs.Add(ViewVfs)
            For Each V As Object In Vfs
                Dim Wrk As Threading.Thread = TryCast(V.GetType().GetField("worker", Flg)?.GetValue(V), Threading.Thread)
                If Wrk IsNot Nothing AndAlso Wrk.IsAlive Then Return True
            Next
            ' The file list makes its images' thumbnails on a thread it doesn't keep (MWFFileView.ThumbnailCreator), which holds
            ' the creator's lock while it waits in Invoke on this thread; the Open/Save press stops the creator under that lock.
            ' Busy while the creator is there: it is stopped here, as the press would, only when its lock is free (busy one more
            ' tick, for an Invoke it had begun).
            Dim Thumbs As Object = View?.GetType().GetField("thumbCreator", Flg)?.GetValue(View)
            If Thumbs Is Nothing Then Return False
            Dim Lck As Object = Thumbs.GetType().GetField("lockobject", Flg).GetValue(Thumbs)
            If Threading.Monitor.TryEnter(Lck) Then
                Try
                    View.GetType().GetMethod("StopThumbnailCreation", Flg).Invoke(View, Nothing)
                Finally
                    Threading.Monitor.Exit(Lck)
                End Try
            End If
            Return True
        End Function

    End Class

End Namespace
