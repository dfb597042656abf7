' Stand-in's own: answers the open/save file dialogs the program shows (OpenFileDialog, SaveFileDialog), so nothing waits for a click.
Imports System.Reflection
Imports System.Windows.Forms

Namespace Autodesk.StandIn

    Partial Public NotInheritable Class FormDriver

        Private Shared ReadOnly FileAnswers As New Queue(Of String())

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
                If Not F.Visible OrElse F.DialogResult <> DialogResult.None Then Continue For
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
                    ' Mono's dialog would open its own "does not exist" box inside this tick, which nothing answers.
                    HostIO.Write("[FileDialog] " & Dlg.Title & ": " & Gone & " not found -> Cancel" & vbLf)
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

        ''' <summary>True while a folder-reading thread of the dialog (its own or its file list's or folder tree's) is still running.</summary>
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
            Return False
        End Function

    End Class

End Namespace
