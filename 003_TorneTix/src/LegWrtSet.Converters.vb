Imports System.ComponentModel
''' <summary>
''' Supplies the fixed list of description sources for the Source property in the grid. The
''' position in the list is the DesSrc setting (0 full, 1 raw).
''' </summary>
Class DesSrcCls : Inherits StringConverter

    Private _DesSrcArr() As String = {"Full", "Raw"}

    Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(_DesSrcArr)
    End Function
    Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class
''' <summary>
''' Supplies the fixed list of raw file outputs for the Output property in the grid. The position
''' in the list is the RawOpt setting (0 nothing, 1 clipboard, 2 file).
''' </summary>
Class RawOptCls : Inherits StringConverter

    Private _RawOptArr() As String = {"Nothing", "Clipboard", "Save File"}

    Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(_RawOptArr)
    End Function
    Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class
