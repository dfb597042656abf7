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
        ''' command that sent it has ended: at the Command: prompt (RunPending), its words answering the prompts of the commands it
        ''' starts; sent by a transparent command, at the prompt that command interrupted (RunTransparent), as in the host.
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

        ''' <summary>Forgets what SendStringToExecute queued and nothing ran (a new session starts with none).</summary>
        Friend Shared Sub ClearPending()
            Pending.Clear()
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
                ' What it sent answers the prompt it interrupted, ahead of the lines still to come.
                Dim Rest As String() = HostIO.Queued.ToArray()
                HostIO.Queued.Clear()
                For Each L As String In Pending.Concat(Rest) : HostIO.Queued.Enqueue(L) : Next
                Pending.Clear()
                HostIO.Write("Resuming " & If(Running, "").ToUpperInvariant() & " command." & vbLf)
            End If
            Return True
        End Function

        ''' <summary>True while the command running was registered with CommandFlags.UsePickSet: its selections take the pick-first set.</summary>
        Friend Shared Function UsesPickSet() As Boolean
            Return Running IsNot Nothing AndAlso Commands.ContainsKey(Running) AndAlso (Commands(Running).Flags And CommandFlags.UsePickSet) <> 0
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
            ElseIf String.Equals(Line, "-INSERT", StringComparison.OrdinalIgnoreCase) Then
                ' The host's own command the program sends to the command line (GenSymMan's insert).
                Doc.RaiseCommandWillStart("-INSERT")
                Doc.Editor.InsertCommand()
                Doc.RaiseCommandEnded("-INSERT")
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

        ''' <summary>
        ''' Runs (name arg …) typed at the prompt. Arguments reach the function as the host passes them: strings as Text, integers
        ''' as Int32, reals as Double, nil and T, a quoted list (or (list …)) of two or three numbers as a Point2d / Point3d, any
        ''' other list between ListBegin and ListEnd. An unbound symbol is nil. A failing call is reported with "; error:".
        ''' </summary>
        Private Shared Sub RunLisp(ByVal Line As String)
            Dim Toks As List(Of String) = LispTokens(Line)
            Dim Pos As Integer = 1
            Dim Vals As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
            Try
                If Toks.Count < 2 OrElse Toks(0) <> "(" Then Throw New FormatException("malformed list on input")
                Dim Nam As String = Toks(1)
                If Not LispFunctions.ContainsKey(Nam) Then
                    HostIO.Write("; error: no function definition: " & If(Nam = ")", "nil", Nam.ToUpperInvariant()) & vbLf)
                    Return
                End If
                Pos = 2
                While Pos < Toks.Count AndAlso Toks(Pos) <> ")"
                    LispArg(Toks, Pos, Vals)
                End While
                If Pos >= Toks.Count Then Throw New FormatException("malformed list on input")
                Dim Result As Object = Invoke(LispFunctions(Nam), New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(Vals.ToArray()))
                HostIO.Write(LispText(Result) & vbLf)
            Catch Ex As TargetInvocationException
                HostIO.Write("; error: " & Ex.InnerException.Message & vbLf)
            Catch Ex As FormatException
                HostIO.Write("; error: " & Ex.Message & vbLf)
            End Try
        End Sub

        ''' <summary>Reads one argument at Pos (moving past it) and adds what the host passes for it.</summary>
        Private Shared Sub LispArg(ByVal Toks As List(Of String), ByRef Pos As Integer, ByVal Vals As List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue))
            Dim Tok As String = Toks(Pos)
            Pos += 1
            Dim D As Double
            If Tok = "'" Then
                If Pos >= Toks.Count Then Throw New FormatException("malformed list on input")
                If Toks(Pos) = "(" Then
                    Pos += 1 : LispList(Toks, Pos, Vals)
                Else
                    Vals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, Toks(Pos).ToUpperInvariant())) : Pos += 1
                End If
            ElseIf Tok = "(" Then
                ' The functions a call's arguments may use: (list …) makes the list its arguments name, (quote x) is 'x.
                If Pos >= Toks.Count Then Throw New FormatException("malformed list on input")
                If String.Equals(Toks(Pos), "list", StringComparison.OrdinalIgnoreCase) Then
                    Pos += 1 : LispList(Toks, Pos, Vals)
                ElseIf String.Equals(Toks(Pos), "quote", StringComparison.OrdinalIgnoreCase) Then
                    Toks(Pos) = "'" : LispArg(Toks, Pos, Vals)
                    If Pos >= Toks.Count OrElse Toks(Pos) <> ")" Then Throw New FormatException("malformed list on input")
                    Pos += 1
                Else
                    Throw New FormatException("no function definition: " & If(Pos < Toks.Count, Toks(Pos).ToUpperInvariant(), "nil"))
                End If
            ElseIf Tok = ")" Then
                Throw New FormatException("extra right paren on input")
            ElseIf Tok.StartsWith("""") Then
                If Tok.Length < 2 OrElse Not Tok.EndsWith("""") Then Throw New FormatException("malformed string on input")
                Dim Txt As String = System.Text.RegularExpressions.Regex.Replace(Tok.Substring(1, Tok.Length - 2), "\\(.)", Function(M) If(M.Groups(1).Value = "n", vbLf, If(M.Groups(1).Value = "t", vbTab, M.Groups(1).Value)))
                Vals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, Txt))
            ElseIf Integer.TryParse(Tok, Nothing) Then
                Vals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Int32, Integer.Parse(Tok)))
            ElseIf Double.TryParse(Tok, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, D) Then
                Vals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Double, D))
            ElseIf String.Equals(Tok, "T", StringComparison.OrdinalIgnoreCase) Then
                Vals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.T_atom))
            Else
                ' nil, and any symbol no value is bound to.
                Vals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Nil))
            End If
        End Sub

        ''' <summary>Reads a list's items up to its closing paren: two or three numbers make a point, () is nil, else ListBegin … ListEnd.</summary>
        Private Shared Sub LispList(ByVal Toks As List(Of String), ByRef Pos As Integer, ByVal Vals As List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue))
            Dim Items As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
            While Pos < Toks.Count AndAlso Toks(Pos) <> ")"
                ' Inside a quoted list every item is a datum: a sub-list needs no quote of its own.
                If Toks(Pos) = "(" AndAlso (Pos + 1 >= Toks.Count OrElse Not String.Equals(Toks(Pos + 1), "list", StringComparison.OrdinalIgnoreCase)) Then
                    Pos += 1 : LispList(Toks, Pos, Items)
                Else
                    LispArg(Toks, Pos, Items)
                End If
            End While
            If Pos >= Toks.Count Then Throw New FormatException("malformed list on input")
            Pos += 1
            Dim Nums As Boolean = Items.All(Function(V) CInt(V.TypeCode) = LispDataType.Int32 OrElse CInt(V.TypeCode) = LispDataType.Double)
            If Items.Count = 0 Then
                Vals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Nil))
            ElseIf Nums AndAlso Items.Count = 3 Then
                Vals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Point3d, New Autodesk.AutoCAD.Geometry.Point3d(Convert.ToDouble(Items(0).Value), Convert.ToDouble(Items(1).Value), Convert.ToDouble(Items(2).Value))))
            ElseIf Nums AndAlso Items.Count = 2 Then
                Vals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Point2d, New Autodesk.AutoCAD.Geometry.Point2d(Convert.ToDouble(Items(0).Value), Convert.ToDouble(Items(1).Value))))
            Else
                Vals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin))
                Vals.AddRange(Items)
                Vals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd))
            End If
        End Sub

        ''' <summary>A LISP function's result as the host prints it: nil, T, numbers, "strings", (lists); a buffer of one atom is that atom.</summary>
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
            If Parts.Count = 1 AndAlso Parts(0) <> "(" Then Return Parts(0)
            Return "(" & String.Join(" ", Parts).Replace("( ", "(").Replace(" )", ")") & ")"
        End Function

        Private Shared Function LispTokens(ByVal Text As String) As List(Of String)
            Dim Lst As New List(Of String)
            For Each M As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(Text, """(?:\\.|[^""\\])*""?|[()']|[^\s()']+")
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
