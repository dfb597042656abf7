' Stand-in for the host's .NET API (Autodesk.AutoCAD.EditorInput): the command line.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.StandIn

Namespace Autodesk.AutoCAD.EditorInput

    Public Class Editor
        Public ReadOnly Property Document As Document
        Friend Sub New(ByVal Doc As Document)
            Document = Doc
        End Sub

        Public Sub WriteMessage(ByVal Message As String, ParamArray Parameter As Object())
            HostIO.Write(If(Parameter Is Nothing OrElse Parameter.Length = 0, Message, String.Format(Message, Parameter)))
        End Sub
    End Class

End Namespace
