' Stand-in for the host's .NET API (Autodesk.Gis.Map.ObjectData): a record is a disposable wrapper, as EntityData's Using blocks take it.
Namespace Autodesk.Gis.Map.ObjectData

    Partial Public Class Record
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
