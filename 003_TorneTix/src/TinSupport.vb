' Declares plain value types for TIN data. They cover triangles as three vertex ids, edges as two
' vertex ids plus a Boolean, a header record holding extents and element counts, and a
' three-coordinate double point.
Partial Public Module TinSupport


#Region "XML Tin Structures"
    Public Structure TinTriangle
        Public Id1 As UInteger
        Public Id2 As UInteger
        Public Id3 As UInteger
    End Structure

    Public Structure TinEdge
        Public Id1 As UInteger
        Public Id2 As UInteger
        Public Int As Boolean
    End Structure
#End Region

#Region "Carlson ITF Tin Structures"
    Public Structure OldHeader
        ''' <summary>
        ''' VBFixedString fixes these strings at 20, 80 and 30 characters for VB file record I/O, so
        ''' the header keeps a constant size.
        ''' </summary>
        <VBFixedString(20)> Dim HdrStr As String
        Dim HdrVer As Short
        <VBFixedString(80)> Dim DesStr As String
        Dim PrjCod As Integer
        <VBFixedString(30)> Dim CreNam As String
        Dim DatTim As Date
        Dim EasMin As Double
        Dim NorMin As Double
        Dim EasMax As Double
        Dim NorMax As Double
        Dim ElvMin As Double
        Dim ElvMax As Double
        Dim NumPts As Integer
        Dim NumEdg As Integer
        Dim NumTri As Integer
    End Structure

    ''' <summary>
    ''' These ids are signed Integer, unlike the UInteger ids in TinEdge and TinTriangle.
    ''' </summary>
    Public Structure OldEdge
        Dim Id1 As Integer
        Dim Id2 As Integer
        Dim Int As Boolean
    End Structure

    Public Structure OldTriangle
        Dim Id1 As Integer
        Dim Id2 As Integer
        Dim Id3 As Integer
        Dim Vis As Boolean
    End Structure


    Public Structure PointD3
        Public X As Double
        Public Y As Double
        Public Z As Double
    End Structure

#End Region

End Module
