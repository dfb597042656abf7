' Stand-in's own: the one input reader and output of the host stand-in, used by the host program and by tests.
Imports System.IO

Namespace Autodesk.StandIn

    ''' <summary>
    ''' Lines a user would type come from Input; prompts, answers and messages go to Output.
    ''' End of input answers every further prompt with Cancel.
    ''' </summary>
    Public NotInheritable Class HostIO

        Public Shared Property Input As TextReader = TextReader.Null
        Public Shared Property Output As TextWriter = Console.Out

        ''' <summary>Stand-in's own: lines the host queued itself (SendStringToExecute), read before Input.</summary>
        Friend Shared ReadOnly Queued As New Queue(Of String)

        ''' <summary>Hands the lines a user would type to the reader (tests and scripted runs).</summary>
        Public Shared Sub Feed(ParamArray Lines As String())
            Queued.Clear()
            Input = New StringReader(String.Join(vbLf, Lines) & If(Lines.Length > 0, vbLf, ""))
        End Sub

        ''' <summary>Prints the prompt, reads one line and echoes it. Nothing at end of input.</summary>
        Public Shared Function Ask(ByVal Prompt As String) As String
            Output.Write(Prompt)
            Dim Line As String = If(Queued.Count > 0, Queued.Dequeue(), Input.ReadLine())
            Output.WriteLine(If(Line, ""))
            Return Line
        End Function

        Public Shared Sub Write(ByVal Text As String)
            Output.Write(Text)
        End Sub

    End Class

End Namespace
