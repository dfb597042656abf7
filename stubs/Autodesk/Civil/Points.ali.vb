' Stand-in for the host's .NET API (Autodesk.Civil.DatabaseServices): attribute type infos are disposable (callers wrap them in Using).
Namespace Autodesk.Civil.DatabaseServices

    Partial Public Class AttributeTypeInfo
        Implements System.IDisposable

        Public Sub Dispose() Implements System.IDisposable.Dispose
        End Sub

    End Class

End Namespace
