' Stand-in's own: the host's command table and command line, used by the host program and by tests.
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.StandIn

    Public NotInheritable Class CommandRunner

        Public Class CommandEntry
            Public Property Name As String
            Public Property Method As MethodInfo
            Public Property Flags As CommandFlags
            Public Property IsLisp As Boolean
        End Class

        Public Shared ReadOnly Commands As New Dictionary(Of String, CommandEntry)(StringComparer.OrdinalIgnoreCase)
        Public Shared ReadOnly LispFunctions As New Dictionary(Of String, CommandEntry)(StringComparer.OrdinalIgnoreCase)
        Public Shared ReadOnly Applications As New List(Of IExtensionApplication)
        Private Shared ReadOnly Instances As New Dictionary(Of Type, Object)
        Private Shared ReadOnly Pending As New Queue(Of String)
        Public Shared Property Running As String

        ''' <summary>Calls Initialize of the assembly's IExtensionApplication and registers its commands and LISP functions.</summary>
        Public Shared Sub LoadPlugin(ByVal Asm As Assembly)
            Dim Types As Type()
            Try
                Types = Asm.GetTypes()
            Catch Ex As ReflectionTypeLoadException
                Types = Ex.Types.Where(Function(T) T IsNot Nothing).ToArray()
            End Try
            For Each T As Type In Types
                For Each M As MethodInfo In T.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                    For Each A As CommandMethodAttribute In M.GetCustomAttributes(GetType(CommandMethodAttribute), False)
                        Commands(A.GlobalName) = New CommandEntry With {.Name = A.GlobalName, .Method = M, .Flags = A.Flags}
                    Next
                    For Each A As LispFunctionAttribute In M.GetCustomAttributes(GetType(LispFunctionAttribute), False)
                        LispFunctions(A.GlobalName) = New CommandEntry With {.Name = A.GlobalName, .Method = M, .IsLisp = True}
                    Next
                Next
            Next
            Dim Ext As ExtensionApplicationAttribute = CType(Attribute.GetCustomAttribute(Asm, GetType(ExtensionApplicationAttribute)), ExtensionApplicationAttribute)
            Dim AppTypes As IEnumerable(Of Type) = If(Ext IsNot Nothing, {Ext.Type}, Types.Where(Function(T) GetType(IExtensionApplication).IsAssignableFrom(T) AndAlso Not T.IsAbstract))
            For Each T As Type In AppTypes
                Dim App As IExtensionApplication = CType(Activator.CreateInstance(T), IExtensionApplication)
                Applications.Add(App)
                App.Initialize()
            Next
        End Sub

        Public Shared Sub Terminate()
            For Each App As IExtensionApplication In Applications
                App.Terminate()
            Next
            Applications.Clear()
        End Sub

        ''' <summary>
        ''' Queues a string sent with SendStringToExecute: each space or line end is an Enter, ^C or Esc a cancel. It runs when the
        ''' current command has ended (RunPending), its words answering the prompts of the commands it starts.
        ''' </summary>
        Friend Shared Sub Queue(ByVal Doc As Document, ByVal Text As String)
            Dim Cur As New Text.StringBuilder()
            Dim Prev As Char = ChrW(0)
            For Each C As Char In Text
                Select Case C
                    Case " "c, ControlChars.Cr
                        Pending.Enqueue(Cur.ToString()) : Cur.Clear()
                    Case ControlChars.Lf
                        If Prev <> ControlChars.Cr Then Pending.Enqueue(Cur.ToString())
                        Cur.Clear()
                    Case ChrW(3), ChrW(27)
                        If Cur.Length > 0 Then Pending.Enqueue(Cur.ToString()) : Cur.Clear()
                        Pending.Enqueue("*Cancel*")
                    Case Else
                        Cur.Append(C)
                End Select
                Prev = C
            Next
            If Cur.Length > 0 Then Pending.Enqueue(Cur.ToString())
        End Sub

        ''' <summary>Runs what SendStringToExecute queued, as if typed at the Command: prompt (tests call it after a job).</summary>
        Public Shared Sub RunPending()
            If Running IsNot Nothing Then Return
            While Pending.Count > 0
                HostIO.Queued.Enqueue(Pending.Dequeue())
            End While
            While HostIO.Queued.Count > 0
                Dim Line As String = HostIO.Ask("Command: ")
                If Not Execute(Line) Then Exit While
            End While
        End Sub

        ''' <summary>A prompt answered with 'NAME runs a registered command inside the current one. False where NAME is none.</summary>
        Friend Shared Function RunTransparent(ByVal Name As String) As Boolean
            Name = Name.Trim().TrimStart("_"c, "."c)
            If Not Commands.ContainsKey(Name) Then Return False
            If (Commands(Name).Flags And CommandFlags.Transparent) = 0 Then
                HostIO.Write("** That command may not be invoked transparently **" & vbLf)
            Else
                HostIO.Write(">>" & vbLf)
                RunCommand(Name)
                HostIO.Write("Resuming " & If(Running, "").ToUpperInvariant() & " command." & vbLf)
            End If
            Return True
        End Function

        ''' <summary>Runs one line typed at the Command: prompt. False for QUIT.</summary>
        Public Shared Function Execute(ByVal Line As String) As Boolean
            Line = Line.Trim()
            If Line = "" OrElse String.Equals(Line, "*Cancel*", StringComparison.OrdinalIgnoreCase) Then Return True
            If Not Line.StartsWith("(") Then Line = Line.TrimStart("_"c, "."c)
            Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
            If Line.StartsWith("(") Then
                RunLisp(Line)
            ElseIf Line.StartsWith("'") AndAlso Commands.ContainsKey(Line.Substring(1).TrimStart("_"c, "."c)) Then
                RunCommand(Line.Substring(1).TrimStart("_"c, "."c))
            ElseIf String.Equals(Line, "OPTIONS", StringComparison.OrdinalIgnoreCase) AndAlso Not Commands.ContainsKey(Line) Then
                Application.ShowOptionsDialog()
            ElseIf String.Equals(Line, "QUIT", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(Line, "EXIT", StringComparison.OrdinalIgnoreCase) Then
                Return False
            ElseIf Line.StartsWith("OPEN ", StringComparison.OrdinalIgnoreCase) Then
                Dim Path As String = Line.Substring(5).Trim().Trim(""""c)
                Try
                    Application.DocumentManager.Open(Path)
                    HostIO.Write("Opened " & Path & vbLf)
                Catch Ex As System.Exception
                    HostIO.Write("Cannot open " & Path & ": " & Ex.Message & vbLf)
                End Try
            ElseIf Line.StartsWith("SAVEAS ", StringComparison.OrdinalIgnoreCase) Then
                Dim Path As String = Line.Substring(7).Trim().Trim(""""c)
                Doc.Database.SaveAs(Path, Autodesk.AutoCAD.DatabaseServices.DwgVersion.Current)
                Doc.Name = Path
                HostIO.Write("Saved " & Path & vbLf)
            ElseIf Commands.ContainsKey(Line) Then
                RunCommand(Line)
            Else
                HostIO.Write("Unknown command """ & Line.ToUpperInvariant() & """.  Press F1 for help." & vbLf)
            End If
            If Running Is Nothing AndAlso Pending.Count > 0 Then RunPending()
            Return True
        End Function

        ''' <summary>Runs a registered command with the CommandWillStart / CommandEnded events around it.</summary>
        Public Shared Sub RunCommand(ByVal Name As String)
            Dim Entry As CommandEntry = Commands(Name)
            Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim Outer As String = Running
            Running = Entry.Name
            Dim OuterCancel As Boolean = Autodesk.AutoCAD.EditorInput.Editor.CancelSeen
            Autodesk.AutoCAD.EditorInput.Editor.CancelSeen = False
            Doc.RaiseCommandWillStart(Entry.Name.ToUpperInvariant())
            Try
                Invoke(Entry, Nothing)
                If Autodesk.AutoCAD.EditorInput.Editor.CancelSeen Then
                    Doc.RaiseCommandCancelled(Entry.Name.ToUpperInvariant())
                Else
                    Doc.RaiseCommandEnded(Entry.Name.ToUpperInvariant())
                End If
            Catch Ex As TargetInvocationException
                HostIO.Write("Error in " & Entry.Name & ": " & Ex.InnerException.ToString() & vbLf)
                Doc.RaiseCommandFailed(Entry.Name.ToUpperInvariant())
            Finally
                Running = Outer
                Autodesk.AutoCAD.EditorInput.Editor.CancelSeen = OuterCancel
            End Try
        End Sub

        Private Shared Sub RunLisp(ByVal Line As String)
            Dim Parts As List(Of String) = LispTokens(Line.Trim("("c, ")"c))
            If Parts.Count = 0 OrElse Not LispFunctions.ContainsKey(Parts(0)) Then
                HostIO.Write("; error: no function definition: " & If(Parts.Count = 0, "nil", Parts(0).ToUpperInvariant()) & vbLf)
                Return
            End If
            Dim Vals As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
            For Each P As String In Parts.Skip(1)
                Dim D As Double
                If P.StartsWith("""") Then
                    Vals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, P.Trim(""""c)))
                ElseIf Integer.TryParse(P, Nothing) Then
                    Vals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Int32, Integer.Parse(P)))
                ElseIf Double.TryParse(P, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, D) Then
                    Vals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Double, D))
                Else
                    Vals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, P))
                End If
            Next
            Dim Result As Object = Invoke(LispFunctions(Parts(0)), New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(Vals.ToArray()))
            HostIO.Write(LispText(Result) & vbLf)
        End Sub

        ''' <summary>A LISP function's result as the host prints it: nil, T, numbers, "strings", (lists).</summary>
        Private Shared Function LispText(ByVal Result As Object) As String
            If Result Is Nothing Then Return "nil"
            If TypeOf Result Is Boolean Then Return If(CBool(Result), "T", "nil")
            If TypeOf Result Is String Then Return """" & CStr(Result) & """"
            If TypeOf Result Is Double Then Return CDbl(Result).ToString("0.0#####", Globalization.CultureInfo.InvariantCulture)
            Dim Rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = TryCast(Result, Autodesk.AutoCAD.DatabaseServices.ResultBuffer)
            If Rb Is Nothing Then Return Convert.ToString(Result, Globalization.CultureInfo.InvariantCulture)
            Dim Parts As New List(Of String)
            For Each V As Autodesk.AutoCAD.DatabaseServices.TypedValue In Rb
                Select Case CInt(V.TypeCode)
                    Case LispDataType.ListBegin : Parts.Add("(")
                    Case LispDataType.ListEnd : Parts.Add(")")
                    Case LispDataType.DottedPair : Parts.Add(".")
                    Case LispDataType.Nil : Parts.Add("nil")
                    Case LispDataType.T_atom : Parts.Add("T")
                    Case Else : Parts.Add(LispText(V.Value))
                End Select
            Next
            Return "(" & String.Join(" ", Parts).Replace("( ", "(").Replace(" )", ")") & ")"
        End Function

        Private Shared Function LispTokens(ByVal Text As String) As List(Of String)
            Dim Lst As New List(Of String)
            For Each M As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(Text, """[^""]*""|\S+")
                Lst.Add(M.Value)
            Next
            Return Lst
        End Function

        Private Shared Function Invoke(ByVal Entry As CommandEntry, ByVal Args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Object
            Dim Target As Object = Nothing
            If Not Entry.Method.IsStatic Then
                If Not Instances.TryGetValue(Entry.Method.DeclaringType, Target) Then
                    Target = Activator.CreateInstance(Entry.Method.DeclaringType)
                    Instances(Entry.Method.DeclaringType) = Target
                End If
            End If
            Dim Params As Object() = If(Entry.Method.GetParameters().Length = 0, Nothing, New Object() {Args})
            Return Entry.Method.Invoke(Target, Params)
        End Function

    End Class

End Namespace
