Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Public Module SupExtResultBuffer
#Region "GetObjectId"
    ''' <summary>
    ''' The entry at RecInd is read as a hex handle string, so "1A3" gives 419; a non-hex value
    ''' throws FormatException.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetObjectId(ByVal ResBuf As ResultBuffer, ByVal RecInd As Integer) As ObjectId

        'Handle to Long Conversion
        Dim HanLng As Long = System.Convert.ToInt64(ResBuf.AsArray(RecInd).Value.ToString, 16)

        Return ActDbs().GetObjectId(False, New Handle(HanLng), 0)

    End Function
#End Region

#Region "ByteCount"
    '<doc>
    '<summary>Total number of bytes in the ResultBufer.</summary>
    '<param name="ResBuf">DxfCode and Value pairs to be added.</param>
    '<remarks>(8 * SglCnt) + (4 * 4ByteCnt) + (2 * 2ByteCnt) + 2ByteEndStr + ((Value + NulCharacter) * StrCnt)</remarks>
    '</doc>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ByteCount(ByVal ResBuf As ResultBuffer) As Integer

        ' Every entry adds 2 on top of its value bytes, including entries with unlisted codes.
        ' Example: string "ABC" plus one 1070 gives (3+1+2)+(2+2) = 10.
        Dim BitCnt As Integer = 0

        Dim ResBufEnm As ResultBufferEnumerator = ResBuf.GetEnumerator
        Do While ResBufEnm.MoveNext
            Dim TypVal As TypedValue = ResBufEnm.Current
            Select Case TypVal.TypeCode
                Case DxfCode.ExtendedDataInteger16 '2 bytes
                    BitCnt = BitCnt + 2
                Case DxfCode.ExtendedDataInteger32 '4 bytes
                    BitCnt = BitCnt + 4
                Case DxfCode.ExtendedDataReal '8 Bytes
                    BitCnt = BitCnt + 8
                Case DxfCode.ExtendedDataAsciiString 'Value + Null Character
                    ' Length counts characters, not encoded bytes.
                    BitCnt = BitCnt + (TypVal.Value.ToString.Length + 1)
            End Select
            'EndStr
            BitCnt = BitCnt + 2
        Loop

        Return BitCnt

    End Function
#End Region

#Region "HandleEquals"
    '<doc>
    'Check typed value's value against the provided 
    'object id's handle as a hexidecimal.
    '</doc>
    <System.Runtime.CompilerServices.Extension()>
    Public Function HandleEquals(ByVal TypVal As TypedValue, ByVal CmpOid As ObjectId) As Boolean
        If TypVal.TypeCode = DxfCode.ExtendedDataHandle Then
            ' The handle is formatted as uppercase hex without leading zeros, so the stored
            ' value must use the same form to match.
            Return IIf(TypVal.Value = CmpOid.Handle.Value.ToString("X"), True, False)
        Else : Return False
        End If

    End Function
#End Region
End Module
