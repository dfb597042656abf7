Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text

Namespace DotNetSupp

    ''' <summary>
    ''' Binary reading and writing. Writers write little-endian (as BinaryWriter does) and take a count: the value
    ''' is written that many times (callers pass 1; CloudFile's LAS header passes 5 for its five zero return
    ''' counts). Readers take BigEnd: True reads big-endian (shapefile headers, ESRI grid headers).
    ''' </summary>
    Public Module GenBinary

        Private Sub Put(ByVal Wrt As BinaryWriter, ByVal Byt() As Byte, ByVal Count As Integer)
            If Not BitConverter.IsLittleEndian Then Array.Reverse(Byt)
            For Rep As Integer = 1 To Count
                Wrt.Write(Byt)
            Next
        End Sub

        Private Function Take(ByVal Rdr As BinaryReader, ByVal Cnt As Integer, ByVal BigEnd As Boolean) As Byte()
            Dim Byt() As Byte = Rdr.ReadBytes(Cnt)
            If Byt.Length < Cnt Then Throw New EndOfStreamException
            If BigEnd = BitConverter.IsLittleEndian Then Array.Reverse(Byt)
            Return Byt
        End Function

        Public Function ReadInt32(ByVal Rdr As BinaryReader, ByVal BigEnd As Boolean) As Integer
            Return BitConverter.ToInt32(Take(Rdr, 4, BigEnd), 0)
        End Function

        Public Function ReadDouble(ByVal Rdr As BinaryReader, ByVal BigEnd As Boolean) As Double
            Return BitConverter.ToDouble(Take(Rdr, 8, BigEnd), 0)
        End Function

        <Extension>
        Public Sub WriteByte(ByVal Wrt As BinaryWriter, ByVal Val As Integer, Optional ByVal Order As Integer = 1)
            Wrt.Write(CByte(Val And &HFF))
        End Sub

        <Extension>
        Public Sub WriteInt16(ByVal Wrt As BinaryWriter, ByVal Val As Long, Optional ByVal Order As Integer = 1)
            Put(Wrt, BitConverter.GetBytes(CShort(Val)), Order)
        End Sub

        Public Sub WriteShort(ByVal Wrt As BinaryWriter, ByVal Val As Integer, Optional ByVal Order As Integer = 1)
            WriteInt16(Wrt, Val, Order)
        End Sub

        Public Sub WriteUInt16(ByVal Wrt As BinaryWriter, ByVal Val As Integer, Optional ByVal Order As Integer = 1)
            Put(Wrt, BitConverter.GetBytes(CUShort(Val)), Order)
        End Sub

        Public Sub WriteUShort(ByVal Wrt As BinaryWriter, ByVal Val As Integer, Optional ByVal Order As Integer = 1)
            WriteUInt16(Wrt, Val, Order)
        End Sub

        <Extension>
        Public Sub WriteInt32(ByVal Wrt As BinaryWriter, ByVal Val As Long, Optional ByVal Order As Integer = 1)
            Put(Wrt, BitConverter.GetBytes(CInt(Val)), Order)
        End Sub

        Public Sub WriteUInt32(ByVal Wrt As BinaryWriter, ByVal Val As Long, Optional ByVal Order As Integer = 1)
            Put(Wrt, BitConverter.GetBytes(CUInt(Val)), Order)
        End Sub

        Public Sub WriteUInt64(ByVal Wrt As BinaryWriter, ByVal Val As ULong, Optional ByVal Order As Integer = 1)
            Put(Wrt, BitConverter.GetBytes(Val), Order)
        End Sub

        <Extension>
        Public Sub WriteSingle(ByVal Wrt As BinaryWriter, ByVal Val As Single, Optional ByVal Order As Integer = 1)
            Put(Wrt, BitConverter.GetBytes(Val), Order)
        End Sub

        <Extension>
        Public Sub WriteDouble(ByVal Wrt As BinaryWriter, ByVal Val As Double, Optional ByVal Order As Integer = 1)
            Put(Wrt, BitConverter.GetBytes(Val), Order)
        End Sub

        ''' <summary>
        ''' The text as ASCII bytes without a length prefix. Length > 0 cuts or fills it with nulls to that many
        ''' bytes; Terminate adds a null after a text written at its own length (Length 0).
        ''' </summary>
        <Extension>
        Public Sub WriteString(ByVal Wrt As BinaryWriter, ByVal Str As String, Optional ByVal Length As Integer = 0, Optional ByVal Terminate As Boolean = False)
            Dim Byt() As Byte = Encoding.ASCII.GetBytes(If(Str, ""))
            If Length > 0 Then
                Dim Fix(Length - 1) As Byte
                Array.Copy(Byt, Fix, Math.Min(Length, Byt.Length))
                Wrt.Write(Fix)
            Else
                Wrt.Write(Byt)
                If Terminate Then Wrt.Write(CByte(0))
            End If
        End Sub

    End Module

    ''' <summary>Byte array helpers.</summary>
    Public Module GenByteArray

        ''' <summary>The bytes read as little-endian unsigned 16-bit values (a TIFF SHORT array, e.g. the GeoKey directory).</summary>
        <Extension>
        Public Function ToIntList(ByVal Byt() As Byte) As List(Of Integer)
            Dim RetLst As New List(Of Integer)
            If Byt Is Nothing Then Return RetLst
            For Idx As Integer = 0 To Byt.Length - 2 Step 2
                RetLst.Add(CInt(Byt(Idx)) Or (CInt(Byt(Idx + 1)) << 8))
            Next
            Return RetLst
        End Function

    End Module

    ''' <summary>Stream helpers.</summary>
    Public Module GenStream

        ''' <summary>How far the reader has read through its stream, 0 to 100.</summary>
        Public Function Percentage(ByVal Rdr As StreamReader) As Integer
            If Rdr Is Nothing OrElse Not Rdr.BaseStream.CanSeek OrElse Rdr.BaseStream.Length = 0 Then Return 0
            Return CInt(Math.Min(100, Math.Max(0, Rdr.BaseStream.Position * 100L \ Rdr.BaseStream.Length)))
        End Function

    End Module

End Namespace
