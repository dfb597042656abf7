' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): drawing files in the stand-in's own plain text format.
Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum DwgVersion
        Current = 0
        Newest = 0
        AC1015 = 23
        AC1024 = 31
        AC1027 = 33
        AC1032 = 36
    End Enum

    Partial Public Class Database
        Public Sub SaveAs(ByVal FileName As String, ByVal Version As DwgVersion)
            Throw New NotImplementedException()
        End Sub
        Public Sub ReadDwgFile(ByVal FileName As String, ByVal Mode As IO.FileShare, ByVal AllowCPConversion As Boolean, ByVal Password As String)
            Throw New NotImplementedException()
        End Sub
    End Class

End Namespace
