' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): ObjectId.GetObject with the locked-layer flag.
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Partial Public Structure ObjectId
        ''' <summary>As GetObject(Mode, OpenErased); the stand-in has no locked layers to refuse.</summary>
        Public Function GetObject(ByVal Mode As OpenMode, ByVal OpenErased As Boolean, ByVal ForceOpenOnLockedLayer As Boolean) As DBObject
            If Target Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NullObjectId)
            Dim Tr As Transaction = Target.Database?.TransactionManager.TopTransaction
            If Tr IsNot Nothing Then Return Tr.GetObject(Me, Mode, OpenErased, ForceOpenOnLockedLayer)
            Return GetObject(Mode, OpenErased)
        End Function
    End Structure

End Namespace
