Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' AttributeReference helpers.
''' </summary>
Public NotInheritable Class SupExtAttributeRef

    ''' <summary>
    ''' Points the object-id fields of an attribute copied from its definition (%&lt;\_ObjId n&gt;%) at the
    ''' block reference that owns it, so its property fields read that reference.
    ''' </summary>
    Public Shared Sub FieldUpdate(ByVal AttRef As AttributeReference, ByVal BlkOid As ObjectId)
        If AttRef.TextString Is Nothing OrElse Not AttRef.TextString.Contains("\_ObjId") Then Return
        AttRef.TextString = Regex.Replace(AttRef.TextString, "\\_ObjId\s+-?\d+", "\_ObjId " & BlkOid.OldIdPtr.ToInt64.ToString)
    End Sub

End Class
