' Stand-in for the CAD host program: loads TorneTix.dll, plays the host's part and reads the command line from standard input.
Imports System.IO
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.StandIn

Namespace Host

    Public Module Program

        ''' <summary>Makes the application and one document: the drawing given, or a new one.</summary>
        Public Sub StartHost(ByVal Drawing As String)
            FormDriver.Install()
            Installed.Setup()
            ' The host's roamable support folder holds its plotter configurations (the plot commands write theirs there).
            IO.Directory.CreateDirectory(IO.Path.Combine(CStr(Application.GetSystemVariable("ROAMABLEROOTPREFIX")), "Plotters", "PMP Files"))
            If String.IsNullOrEmpty(Drawing) Then
                Application.DocumentManager.AddDocument(New Database(True, False), "Drawing1.dwg")
            Else
                Application.DocumentManager.Open(Drawing)
            End If
        End Sub

        ''' <summary>Loads the plug-in the way the host does: Initialize, then every command and LISP function registered.</summary>
        Public Function LoadPlugin(ByVal DllPath As String) As Assembly
            Dim Asm As Assembly = Assembly.LoadFrom(DllPath)
            CommandRunner.LoadPlugin(Asm)
            HostIO.Write("Loaded " & Path.GetFileName(DllPath) & ": " & CommandRunner.Commands.Count & " commands, " & CommandRunner.LispFunctions.Count & " LISP functions." & vbLf)
            Return Asm
        End Function

        ''' <summary>Reads Command: lines until QUIT or end of input.</summary>
        Public Sub CommandLoop()
            Do
                Dim Line As String = HostIO.Ask("Command: ")
                If Line Is Nothing Then Exit Do
                If Not CommandRunner.Execute(Line) Then Exit Do
            Loop
            CommandRunner.Terminate()
        End Sub

        ''' <summary>
        ''' The CAD host is a native program: the host runs in a second domain, where the plug-in sees no managed entry
        ''' assembly (My.Application.Info names the plug-in). Unloading the domain runs its finalizers, which write Mono's
        ''' registry to disk; Mono can hang unloading it, so the unload gets a few seconds before the process ends.
        ''' </summary>
        Public Function Main(ByVal Args As String()) As Integer
            Dim Domain As AppDomain = AppDomain.CreateDomain("Host", Nothing, AppDomain.CurrentDomain.SetupInformation)
            Domain.SetData("Args", Args)
            Domain.DoCallBack(AddressOf Run)
            Dim Unloading As New Threading.Thread(Sub()
                                                      Try
                                                          AppDomain.Unload(Domain)
                                                      Catch
                                                      End Try
                                                  End Sub) With {.IsBackground = True}
            Unloading.Start() : Unloading.Join(5000)
            Environment.Exit(0)
            Return 0
        End Function

        Public Sub Run()
            Dim Args As String() = CType(AppDomain.CurrentDomain.GetData("Args"), String())
            HostIO.Input = Console.In
            HostIO.Output = Console.Out
            StartHost(If(Args.Length > 0, Args(0), Nothing))
            LoadPlugin(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TorneTix.dll"))
            CommandLoop()
        End Sub

    End Module

End Namespace
