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

        Friend Shared Sub Queue(ByVal Doc As Document, ByVal Text As String)
            For Each Part As String In Text.Split({vbCr, vbLf, " "c}, StringSplitOptions.RemoveEmptyEntries)
                Pending.Enqueue(Part)
            Next
        End Sub

        ''' <summary>Runs one line typed at the Command: prompt. False for QUIT.</summary>
        Public Shared Function Execute(ByVal Line As String) As Boolean
            Line = Line.Trim()
            If Line = "" Then Return True
            Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
            If Line.StartsWith("(") Then
                RunLisp(Line)
            ElseIf Line.StartsWith("'") AndAlso Commands.ContainsKey(Line.Substring(1)) Then
                RunCommand(Line.Substring(1))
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
            While Pending.Count > 0
                If Not Execute(Pending.Dequeue()) Then Return False
            End While
            Return True
        End Function

        ''' <summary>Runs a registered command with the CommandWillStart / CommandEnded events around it.</summary>
        Public Shared Sub RunCommand(ByVal Name As String)
            Dim Entry As CommandEntry = Commands(Name)
            Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim Outer As String = Running
            Running = Entry.Name
            Doc.RaiseCommandWillStart(Entry.Name.ToUpperInvariant())
            Try
                Invoke(Entry, Nothing)
                Doc.RaiseCommandEnded(Entry.Name.ToUpperInvariant())
            Catch Ex As TargetInvocationException
                HostIO.Write("Error in " & Entry.Name & ": " & Ex.InnerException.ToString() & vbLf)
                Doc.RaiseCommandFailed(Entry.Name.ToUpperInvariant())
            Finally
                Running = Outer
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
            HostIO.Write(If(Result Is Nothing, "nil", Result.ToString()) & vbLf)
        End Sub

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
