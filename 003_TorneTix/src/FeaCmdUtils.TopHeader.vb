Imports System.Reflection

Partial Module FeaCmdUtils

    ''' <summary>
    ''' The header line of a feature-line command, named after the method that runs it
    ''' (EditCommands calls it with its own name).
    ''' </summary>
    Private Function TopHeader(ByVal MthNam As String) As String
        Return "DS> FeaCmdUtils." & MthNam
    End Function

End Module
