' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): where a multiline text keeps its field.

Namespace Autodesk.AutoCAD.DatabaseServices

    Partial Public Class MText
        ''' <summary>As the host keeps it: the field under "TEXT" in the "ACAD_FIELD" dictionary of the text's extension dictionary (texts in a drawing).</summary>
        Private Sub KeepField(ByVal Fld As Field)
            Fld.Host = Me
            If Db Is Nothing Then Return
            CreateExtensionDictionary()
            Dim Ext As DBDictionary = CType(ExtDict, DBDictionary)
            If Not Ext.Contains("ACAD_FIELD") Then Ext.SetAt("ACAD_FIELD", New DBDictionary())
            CType(Ext.GetAt("ACAD_FIELD").Target, DBDictionary).SetAt("TEXT", Fld)
        End Sub
    End Class

    Partial Public Class Field
        ''' <summary>Stand-in's own: the text showing this field; evaluating the field shows its new value there.</summary>
        Friend Host As MText
    End Class

End Namespace
