' Stand-in for the LASzip.Net library (not served): the members the program calls (laszip, laszip_header, laszip_point,
' laszip_vlr, laszip_evlr). It reads and writes uncompressed LAS 1.2, 1.3 and 1.4 files (point formats 0-10, VLRs, EVLRs).
' Compression is not done: a compressed (.laz) file is refused by open_reader (a non-zero error code, as the library does on
' an error, and get_error tells why); open_writer asked to compress writes the plain point records under the name given.

Imports System.IO
Imports System.Text

Namespace LASzip.Net

    Public Class laszip_vlr
        Public reserved As UShort
        Public user_id As Byte() = New Byte(15) {}
        Public record_id As UShort
        Public record_length_after_header As UShort
        Public description As Byte() = New Byte(31) {}
        Public data As Byte()
    End Class

    Public Class laszip_evlr
        Public reserved As UShort
        Public user_id As Byte() = New Byte(15) {}
        Public record_id As UShort
        Public record_length_after_header As ULong
        Public description As Byte() = New Byte(31) {}
        Public data As Byte()
    End Class

    Public Class laszip_header
        Public file_source_ID As UShort
        Public global_encoding As UShort
        Public project_ID_GUID_data_1 As UInteger
        Public project_ID_GUID_data_2 As UShort
        Public project_ID_GUID_data_3 As UShort
        Public project_ID_GUID_data_4 As Byte() = New Byte(7) {}
        Public version_major As Byte = 1
        Public version_minor As Byte = 2
        Public system_identifier As Byte() = New Byte(31) {}
        Public generating_software As Byte() = New Byte(31) {}
        Public file_creation_day As UShort
        Public file_creation_year As UShort
        Public header_size As UShort = 227
        Public offset_to_point_data As UInteger = 227
        Public number_of_variable_length_records As UInteger
        Public point_data_format As Byte
        Public point_data_record_length As UShort = 20
        Public number_of_point_records As UInteger
        Public number_of_points_by_return As UInteger() = New UInteger(4) {}
        Public x_scale_factor As Double = 0.01
        Public y_scale_factor As Double = 0.01
        Public z_scale_factor As Double = 0.01
        Public x_offset As Double
        Public y_offset As Double
        Public z_offset As Double
        Public max_x As Double
        Public min_x As Double
        Public max_y As Double
        Public min_y As Double
        Public max_z As Double
        Public min_z As Double
        Public start_of_waveform_data_packet_record As ULong
        Public start_of_first_extended_variable_length_record As ULong
        Public number_of_extended_variable_length_records As UInteger
        Public extended_number_of_point_records As ULong
        Public extended_number_of_points_by_return As ULong() = New ULong(14) {}
        Public vlrs As New List(Of laszip_vlr)
    End Class

    ''' <summary>One point record. Formats 0-5 keep the class in the low five bits (classification); formats 6-10 keep the
    ''' whole class byte in extended_classification and classification holds it when it is below 32.</summary>
    Public Class laszip_point
        Public X As Integer
        Public Y As Integer
        Public Z As Integer
        Public intensity As UShort
        Public return_number As Byte
        Public number_of_returns As Byte
        Public scan_direction_flag As Byte
        Public edge_of_flight_line As Byte
        Public classification As Byte
        Public synthetic_flag As Byte
        Public keypoint_flag As Byte
        Public withheld_flag As Byte
        Public scan_angle_rank As SByte
        Public user_data As Byte
        Public point_source_ID As UShort
        Public extended_scan_angle As Short
        Public extended_scanner_channel As Byte
        Public extended_classification As Byte
        Public extended_return_number As Byte
        Public extended_number_of_returns As Byte
        Public gps_time As Double
        Public rgb As UShort() = New UShort(3) {}
        Public wave_packet As Byte() = New Byte(28) {}
    End Class

    Public Class laszip
        Public header As New laszip_header
        Public point As New laszip_point
        Public evlrs As List(Of laszip_evlr)

        Private _Error As String = ""
        Private _ReadStream As FileStream
        Private _Reader As BinaryReader
        Private _ReadCount As ULong
        Private _ReadTotal As ULong
        Private _WriteStream As FileStream
        Private _Writer As BinaryWriter
        Private _WriteCount As ULong

        Private Shared ReadOnly FormatSizes As UShort() = {20, 28, 26, 34, 57, 63, 30, 36, 38, 59, 67}

        Public Function get_error() As String
            Return _Error
        End Function

        Private Function Fail(ByVal Msg As String) As Integer
            _Error = Msg
            Return 1
        End Function

        ''' <summary>Header, point and EVLRs back to their empty state.</summary>
        Public Function clean() As Integer
            If _Reader IsNot Nothing OrElse _Writer IsNot Nothing Then Return Fail("cannot clean while a reader or writer is open")
            header = New laszip_header
            point = New laszip_point
            evlrs = Nothing
            _Error = ""
            Return 0
        End Function

#Region " READER "

        Public Function open_reader(ByVal file_name As String, ByRef is_compressed As Boolean) As Integer
            is_compressed = False
            If _Reader IsNot Nothing Then close_reader()
            header = New laszip_header
            point = New laszip_point
            evlrs = Nothing
            If Not File.Exists(file_name) Then Return Fail("cannot open file '" & file_name & "'")
            Dim Str As FileStream = Nothing
            Try
                Str = New FileStream(file_name, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim Rdr As New BinaryReader(Str)
                Dim Hdr As New laszip_header
                If Str.Length < 227 OrElse Encoding.ASCII.GetString(Rdr.ReadBytes(4)) <> "LASF" Then
                    Str.Dispose()
                    Return Fail("file '" & file_name & "' is not a LAS file")
                End If
                Hdr.file_source_ID = Rdr.ReadUInt16()
                Hdr.global_encoding = Rdr.ReadUInt16()
                Hdr.project_ID_GUID_data_1 = Rdr.ReadUInt32()
                Hdr.project_ID_GUID_data_2 = Rdr.ReadUInt16()
                Hdr.project_ID_GUID_data_3 = Rdr.ReadUInt16()
                Hdr.project_ID_GUID_data_4 = Rdr.ReadBytes(8)
                Hdr.version_major = Rdr.ReadByte()
                Hdr.version_minor = Rdr.ReadByte()
                Hdr.system_identifier = Rdr.ReadBytes(32)
                Hdr.generating_software = Rdr.ReadBytes(32)
                Hdr.file_creation_day = Rdr.ReadUInt16()
                Hdr.file_creation_year = Rdr.ReadUInt16()
                Hdr.header_size = Rdr.ReadUInt16()
                Hdr.offset_to_point_data = Rdr.ReadUInt32()
                Hdr.number_of_variable_length_records = Rdr.ReadUInt32()
                Hdr.point_data_format = Rdr.ReadByte()
                Hdr.point_data_record_length = Rdr.ReadUInt16()
                Hdr.number_of_point_records = Rdr.ReadUInt32()
                For Idx As Integer = 0 To 4 : Hdr.number_of_points_by_return(Idx) = Rdr.ReadUInt32() : Next
                Hdr.x_scale_factor = Rdr.ReadDouble() : Hdr.y_scale_factor = Rdr.ReadDouble() : Hdr.z_scale_factor = Rdr.ReadDouble()
                Hdr.x_offset = Rdr.ReadDouble() : Hdr.y_offset = Rdr.ReadDouble() : Hdr.z_offset = Rdr.ReadDouble()
                Hdr.max_x = Rdr.ReadDouble() : Hdr.min_x = Rdr.ReadDouble()
                Hdr.max_y = Rdr.ReadDouble() : Hdr.min_y = Rdr.ReadDouble()
                Hdr.max_z = Rdr.ReadDouble() : Hdr.min_z = Rdr.ReadDouble()
                If Hdr.version_minor >= 3 AndAlso Hdr.header_size >= 235 Then
                    Hdr.start_of_waveform_data_packet_record = Rdr.ReadUInt64()
                End If
                If Hdr.version_minor >= 4 AndAlso Hdr.header_size >= 375 Then
                    Hdr.start_of_first_extended_variable_length_record = Rdr.ReadUInt64()
                    Hdr.number_of_extended_variable_length_records = Rdr.ReadUInt32()
                    Hdr.extended_number_of_point_records = Rdr.ReadUInt64()
                    For Idx As Integer = 0 To 14 : Hdr.extended_number_of_points_by_return(Idx) = Rdr.ReadUInt64() : Next
                End If
                ' bit 7 (or bit 6) of the format byte marks LASzip-compressed points
                If (Hdr.point_data_format And &HC0) <> 0 Then
                    is_compressed = True
                    Str.Dispose()
                    Return Fail("file '" & file_name & "' is compressed (LAZ): compression is not done by this stand-in")
                End If
                If Hdr.point_data_format > 10 OrElse Hdr.point_data_record_length < FormatSizes(Hdr.point_data_format) Then
                    Str.Dispose()
                    Return Fail("point data format " & Hdr.point_data_format & " with record length " & Hdr.point_data_record_length & " is not valid")
                End If
                ' variable length records follow the header
                Str.Seek(Hdr.header_size, SeekOrigin.Begin)
                For Idx As UInteger = 1 To Hdr.number_of_variable_length_records
                    If Str.Position + 54 > Hdr.offset_to_point_data Then Exit For
                    Dim Vlr As New laszip_vlr
                    Vlr.reserved = Rdr.ReadUInt16()
                    Vlr.user_id = Rdr.ReadBytes(16)
                    Vlr.record_id = Rdr.ReadUInt16()
                    Vlr.record_length_after_header = Rdr.ReadUInt16()
                    Vlr.description = Rdr.ReadBytes(32)
                    If Vlr.record_length_after_header > 0 Then Vlr.data = Rdr.ReadBytes(Vlr.record_length_after_header)
                    Hdr.vlrs.Add(Vlr)
                Next
                header = Hdr
                _ReadStream = Str
                _Reader = Rdr
                _ReadCount = 0
                _ReadTotal = If(Hdr.number_of_point_records <> 0UI, CULng(Hdr.number_of_point_records), Hdr.extended_number_of_point_records)
                Str.Seek(Hdr.offset_to_point_data, SeekOrigin.Begin)
                _Error = ""
                Return 0
            Catch Ex As Exception
                If Str IsNot Nothing Then Str.Dispose()
                header = New laszip_header
                Return Fail("reading header of '" & file_name & "': " & Ex.Message)
            End Try
        End Function

        ''' <summary>Reads the extended variable length records (LAS 1.4) into evlrs; the point position is kept.</summary>
        Public Function read_evlrs() As Integer
            If _Reader Is Nothing Then Return Fail("reader is not open")
            evlrs = New List(Of laszip_evlr)
            If header.number_of_extended_variable_length_records = 0 OrElse header.start_of_first_extended_variable_length_record = 0 Then Return 0
            Dim Keep As Long = _ReadStream.Position
            Try
                _ReadStream.Seek(CLng(header.start_of_first_extended_variable_length_record), SeekOrigin.Begin)
                For Idx As UInteger = 1 To header.number_of_extended_variable_length_records
                    If _ReadStream.Position + 60 > _ReadStream.Length Then Exit For
                    Dim Evl As New laszip_evlr
                    Evl.reserved = _Reader.ReadUInt16()
                    Evl.user_id = _Reader.ReadBytes(16)
                    Evl.record_id = _Reader.ReadUInt16()
                    Evl.record_length_after_header = _Reader.ReadUInt64()
                    Evl.description = _Reader.ReadBytes(32)
                    If Evl.record_length_after_header > 0 Then Evl.data = _Reader.ReadBytes(CInt(Evl.record_length_after_header))
                    evlrs.Add(Evl)
                Next
            Finally
                _ReadStream.Seek(Keep, SeekOrigin.Begin)
            End Try
            Return 0
        End Function

        ''' <summary>Reads the next point record into point; non-zero when there is none left or the file ends.</summary>
        Public Function read_point() As Integer
            If _Reader Is Nothing Then Return Fail("reader is not open")
            If _ReadCount >= _ReadTotal Then Return Fail("no more points (" & _ReadTotal & " read)")
            ' Each record is read at its full header length, but only the bytes the format defines
            ' (see FormatSizes) are decoded. For example, format 1 with record length 32 has 4
            ' bytes per point beyond the 28 that this stub drops. LASzip keeps such bytes in the
            ' point's extra_bytes instead.
            Dim Rec As Byte() = _Reader.ReadBytes(header.point_data_record_length)
            If Rec.Length < header.point_data_record_length Then Return Fail("file ends inside point " & _ReadCount)
            _ReadCount += 1UL
            Dim Pnt As New laszip_point
            Dim Fmt As Integer = header.point_data_format
            Pnt.X = BitConverter.ToInt32(Rec, 0)
            Pnt.Y = BitConverter.ToInt32(Rec, 4)
            Pnt.Z = BitConverter.ToInt32(Rec, 8)
            Pnt.intensity = BitConverter.ToUInt16(Rec, 12)
            Dim RgbAt As Integer = -1, WaveAt As Integer = -1
            If Fmt <= 5 Then
                Pnt.return_number = CByte(Rec(14) And 7)
                Pnt.number_of_returns = CByte((Rec(14) >> 3) And 7)
                Pnt.scan_direction_flag = CByte((Rec(14) >> 6) And 1)
                Pnt.edge_of_flight_line = CByte((Rec(14) >> 7) And 1)
                Pnt.classification = CByte(Rec(15) And 31)
                Pnt.synthetic_flag = CByte((Rec(15) >> 5) And 1)
                Pnt.keypoint_flag = CByte((Rec(15) >> 6) And 1)
                Pnt.withheld_flag = CByte((Rec(15) >> 7) And 1)
                Pnt.scan_angle_rank = CSByte(If(Rec(16) > 127, CInt(Rec(16)) - 256, CInt(Rec(16))))
                Pnt.user_data = Rec(17)
                Pnt.point_source_ID = BitConverter.ToUInt16(Rec, 18)
                If Fmt = 1 OrElse Fmt >= 3 Then Pnt.gps_time = BitConverter.ToDouble(Rec, 20)
                If Fmt = 2 Then RgbAt = 20
                If Fmt = 3 OrElse Fmt = 5 Then RgbAt = 28
                If Fmt = 4 Then WaveAt = 28
                If Fmt = 5 Then WaveAt = 34
            Else
                Pnt.extended_return_number = CByte(Rec(14) And 15)
                Pnt.extended_number_of_returns = CByte((Rec(14) >> 4) And 15)
                Pnt.return_number = CByte(Math.Min(7, CInt(Pnt.extended_return_number)))
                Pnt.number_of_returns = CByte(Math.Min(7, CInt(Pnt.extended_number_of_returns)))
                Pnt.synthetic_flag = CByte(Rec(15) And 1)
                Pnt.keypoint_flag = CByte((Rec(15) >> 1) And 1)
                Pnt.withheld_flag = CByte((Rec(15) >> 2) And 1)
                Pnt.extended_scanner_channel = CByte((Rec(15) >> 4) And 3)
                Pnt.scan_direction_flag = CByte((Rec(15) >> 6) And 1)
                Pnt.edge_of_flight_line = CByte((Rec(15) >> 7) And 1)
                Pnt.extended_classification = Rec(16)
                Pnt.classification = If(Rec(16) < 32, Rec(16), CByte(0))
                Pnt.user_data = Rec(17)
                Pnt.extended_scan_angle = BitConverter.ToInt16(Rec, 18)
                Pnt.point_source_ID = BitConverter.ToUInt16(Rec, 20)
                Pnt.gps_time = BitConverter.ToDouble(Rec, 22)
                If Fmt = 7 OrElse Fmt = 8 OrElse Fmt = 10 Then RgbAt = 30
                If Fmt = 9 Then WaveAt = 30
                If Fmt = 10 Then WaveAt = 38
            End If
            If RgbAt >= 0 Then
                For Idx As Integer = 0 To 2 : Pnt.rgb(Idx) = BitConverter.ToUInt16(Rec, RgbAt + Idx * 2) : Next
                If Fmt = 8 OrElse Fmt = 10 Then Pnt.rgb(3) = BitConverter.ToUInt16(Rec, 36)
            End If
            If WaveAt >= 0 Then Array.Copy(Rec, WaveAt, Pnt.wave_packet, 0, 29)
            point = Pnt
            Return 0
        End Function

        ''' <summary>The current point's coordinates with scale and offset applied.</summary>
        Public Function get_coordinates(ByVal coordinates As Double()) As Integer
            coordinates(0) = header.x_scale_factor * point.X + header.x_offset
            coordinates(1) = header.y_scale_factor * point.Y + header.y_offset
            coordinates(2) = header.z_scale_factor * point.Z + header.z_offset
            Return 0
        End Function

        Public Function close_reader() As Integer
            If _Reader Is Nothing Then Return Fail("reader is not open")
            _Reader.Dispose()
            _ReadStream.Dispose()
            _Reader = Nothing
            _ReadStream = Nothing
            Return 0
        End Function

#End Region

#Region " WRITER "

        Public Function set_coordinates(ByVal coordinates As Double()) As Integer
            point.X = CInt(Math.Round((coordinates(0) - header.x_offset) / header.x_scale_factor))
            point.Y = CInt(Math.Round((coordinates(1) - header.y_offset) / header.y_scale_factor))
            point.Z = CInt(Math.Round((coordinates(2) - header.z_offset) / header.z_scale_factor))
            Return 0
        End Function

        ''' <summary>Opens an uncompressed LAS file for writing and writes the header and VLRs as they are set now (compress is not done:
        ''' the records are plain whatever it says).</summary>
        Public Function open_writer(ByVal file_name As String, ByVal compress As Boolean) As Integer
            If _Writer IsNot Nothing Then Return Fail("writer is already open")
            Dim Fmt As Integer = header.point_data_format
            If Fmt > 10 Then Return Fail("point data format " & Fmt & " is not valid")
            If header.point_data_record_length < FormatSizes(Fmt) Then header.point_data_record_length = FormatSizes(Fmt)
            If header.version_minor < 2 Then header.version_minor = 2
            If header.version_minor > 4 Then header.version_minor = 4
            If Fmt > 5 AndAlso header.version_minor < 4 Then Return Fail("point data format " & Fmt & " needs LAS 1.4")
            header.version_major = 1
            header.header_size = If(header.version_minor = 2, 227US, If(header.version_minor = 3, 235US, 375US))
            header.number_of_variable_length_records = CUInt(header.vlrs.Count)
            Dim VlrLen As Long = 0
            For Each Vlr In header.vlrs
                Vlr.record_length_after_header = CUShort(If(Vlr.data Is Nothing, 0, Vlr.data.Length))
                VlrLen += 54 + Vlr.record_length_after_header
            Next
            header.offset_to_point_data = CUInt(header.header_size + VlrLen)
            Try
                _WriteStream = New FileStream(file_name, FileMode.Create, FileAccess.Write)
                _Writer = New BinaryWriter(_WriteStream)
                _WriteCount = 0
                WriteHeader()
                For Each Vlr In header.vlrs
                    _Writer.Write(Vlr.reserved)
                    _Writer.Write(Fixed(Vlr.user_id, 16))
                    _Writer.Write(Vlr.record_id)
                    _Writer.Write(Vlr.record_length_after_header)
                    _Writer.Write(Fixed(Vlr.description, 32))
                    If Vlr.data IsNot Nothing Then _Writer.Write(Vlr.data)
                Next
            Catch Ex As Exception
                If _WriteStream IsNot Nothing Then _WriteStream.Dispose()
                _Writer = Nothing : _WriteStream = Nothing
                Return Fail("cannot open '" & file_name & "' for writing: " & Ex.Message)
            End Try
            _Error = ""
            Return 0
        End Function

        Private Shared Function Fixed(ByVal Src As Byte(), ByVal Len As Integer) As Byte()
            Dim Res(Len - 1) As Byte
            If Src IsNot Nothing Then Array.Copy(Src, Res, Math.Min(Len, Src.Length))
            Return Res
        End Function

        Private Sub WriteHeader()
            Dim W As BinaryWriter = _Writer
            W.Write(Encoding.ASCII.GetBytes("LASF"))
            W.Write(header.file_source_ID)
            W.Write(header.global_encoding)
            W.Write(header.project_ID_GUID_data_1)
            W.Write(header.project_ID_GUID_data_2)
            W.Write(header.project_ID_GUID_data_3)
            W.Write(Fixed(header.project_ID_GUID_data_4, 8))
            W.Write(header.version_major)
            W.Write(header.version_minor)
            W.Write(Fixed(header.system_identifier, 32))
            W.Write(Fixed(header.generating_software, 32))
            W.Write(header.file_creation_day)
            W.Write(header.file_creation_year)
            W.Write(header.header_size)
            W.Write(header.offset_to_point_data)
            W.Write(header.number_of_variable_length_records)
            W.Write(header.point_data_format)
            W.Write(header.point_data_record_length)
            W.Write(header.number_of_point_records)
            For Idx As Integer = 0 To 4 : W.Write(header.number_of_points_by_return(Idx)) : Next
            W.Write(header.x_scale_factor) : W.Write(header.y_scale_factor) : W.Write(header.z_scale_factor)
            W.Write(header.x_offset) : W.Write(header.y_offset) : W.Write(header.z_offset)
            W.Write(header.max_x) : W.Write(header.min_x)
            W.Write(header.max_y) : W.Write(header.min_y)
            W.Write(header.max_z) : W.Write(header.min_z)
            If header.version_minor >= 3 Then W.Write(header.start_of_waveform_data_packet_record)
            If header.version_minor >= 4 Then
                W.Write(header.start_of_first_extended_variable_length_record)
                W.Write(header.number_of_extended_variable_length_records)
                W.Write(header.extended_number_of_point_records)
                For Idx As Integer = 0 To 14 : W.Write(header.extended_number_of_points_by_return(Idx)) : Next
            End If
        End Sub

        ''' <summary>Writes point as the next record in the header's point data format.</summary>
        Public Function write_point() As Integer
            If _Writer Is Nothing Then Return Fail("writer is not open")
            Dim Fmt As Integer = header.point_data_format
            ' The record is sized by the header's record length, so any bytes past the format's
            ' base size stay zero in this stub. LASzip fills that space from the point's
            ' extra_bytes instead.
            Dim Rec(header.point_data_record_length - 1) As Byte
            Dim Pnt As laszip_point = point
            BitConverter.GetBytes(Pnt.X).CopyTo(Rec, 0)
            BitConverter.GetBytes(Pnt.Y).CopyTo(Rec, 4)
            BitConverter.GetBytes(Pnt.Z).CopyTo(Rec, 8)
            BitConverter.GetBytes(Pnt.intensity).CopyTo(Rec, 12)
            Dim RgbAt As Integer = -1, WaveAt As Integer = -1
            If Fmt <= 5 Then
                Rec(14) = CByte((Pnt.return_number And 7) Or ((Pnt.number_of_returns And 7) << 3) Or ((Pnt.scan_direction_flag And 1) << 6) Or ((Pnt.edge_of_flight_line And 1) << 7))
                Rec(15) = CByte((Pnt.classification And 31) Or ((Pnt.synthetic_flag And 1) << 5) Or ((Pnt.keypoint_flag And 1) << 6) Or ((Pnt.withheld_flag And 1) << 7))
                Rec(16) = CByte(CInt(Pnt.scan_angle_rank) And 255)
                Rec(17) = Pnt.user_data
                BitConverter.GetBytes(Pnt.point_source_ID).CopyTo(Rec, 18)
                If Fmt = 1 OrElse Fmt >= 3 Then BitConverter.GetBytes(Pnt.gps_time).CopyTo(Rec, 20)
                If Fmt = 2 Then RgbAt = 20
                If Fmt = 3 OrElse Fmt = 5 Then RgbAt = 28
                If Fmt = 4 Then WaveAt = 28
                If Fmt = 5 Then WaveAt = 34
            Else
                Dim RetNum As Integer = If(Pnt.extended_return_number > 0, Pnt.extended_return_number, Pnt.return_number)
                Dim RetCnt As Integer = If(Pnt.extended_number_of_returns > 0, Pnt.extended_number_of_returns, Pnt.number_of_returns)
                Rec(14) = CByte((RetNum And 15) Or ((RetCnt And 15) << 4))
                Rec(15) = CByte((Pnt.synthetic_flag And 1) Or ((Pnt.keypoint_flag And 1) << 1) Or ((Pnt.withheld_flag And 1) << 2) Or ((Pnt.extended_scanner_channel And 3) << 4) Or ((Pnt.scan_direction_flag And 1) << 6) Or ((Pnt.edge_of_flight_line And 1) << 7))
                Rec(16) = If(Pnt.extended_classification > 0, Pnt.extended_classification, Pnt.classification)
                Rec(17) = Pnt.user_data
                BitConverter.GetBytes(Pnt.extended_scan_angle).CopyTo(Rec, 18)
                BitConverter.GetBytes(Pnt.point_source_ID).CopyTo(Rec, 20)
                BitConverter.GetBytes(Pnt.gps_time).CopyTo(Rec, 22)
                If Fmt = 7 OrElse Fmt = 8 OrElse Fmt = 10 Then RgbAt = 30
                If Fmt = 9 Then WaveAt = 30
                If Fmt = 10 Then WaveAt = 38
            End If
            If RgbAt >= 0 Then
                For Idx As Integer = 0 To 2 : BitConverter.GetBytes(Pnt.rgb(Idx)).CopyTo(Rec, RgbAt + Idx * 2) : Next
                If Fmt = 8 OrElse Fmt = 10 Then BitConverter.GetBytes(Pnt.rgb(3)).CopyTo(Rec, 36)
            End If
            If WaveAt >= 0 Then Array.Copy(Pnt.wave_packet, 0, Rec, WaveAt, 29)
            _Writer.Write(Rec)
            _WriteCount += 1UL
            Return 0
        End Function

        ''' <summary>Writes the EVLRs (LAS 1.4) after the points, brings the header's start and count up to date and closes.</summary>
        Public Function close_writer() As Integer
            If _Writer Is Nothing Then Return Fail("writer is not open")
            Try
                If header.version_minor >= 4 AndAlso evlrs IsNot Nothing AndAlso evlrs.Count > 0 Then
                    header.start_of_first_extended_variable_length_record = CULng(_WriteStream.Position)
                    header.number_of_extended_variable_length_records = CUInt(evlrs.Count)
                    For Each Evl In evlrs
                        Evl.record_length_after_header = CULng(If(Evl.data Is Nothing, 0, Evl.data.Length))
                        _Writer.Write(Evl.reserved)
                        _Writer.Write(Fixed(Evl.user_id, 16))
                        _Writer.Write(Evl.record_id)
                        _Writer.Write(Evl.record_length_after_header)
                        _Writer.Write(Fixed(Evl.description, 32))
                        If Evl.data IsNot Nothing Then _Writer.Write(Evl.data)
                    Next
                    _WriteStream.Seek(0, SeekOrigin.Begin)
                    WriteHeader()
                End If
                If _WriteCount <> If(header.number_of_point_records <> 0UI, CULng(header.number_of_point_records), header.extended_number_of_point_records) Then
                    _Error = "header count differs from the " & _WriteCount & " points written"
                End If
            Finally
                _Writer.Dispose()
                _WriteStream.Dispose()
                _Writer = Nothing
                _WriteStream = Nothing
            End Try
            Return 0
        End Function

#End Region

    End Class

End Namespace
