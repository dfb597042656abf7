Imports Autodesk.AutoCAD.Geometry

'   Collects lidar points and saves them as one LAS file through LASzip. For each point: SetPoint (or
'   SetElevation), SetClass, SetIntensity, SetColor, then AddPoint; the values set stay for the next point until
'   set again. SaveAs writes them all (LAS 1.2, point format 2 with colour, else 0); Abort drops them.
'   A target LASzip refuses (a compressed .laz, a path that can't be written) makes SaveAs return False.

Public Class LidarWriter
    Implements IDisposable

    Private Structure LidarPoint
        Public X As Double
        Public Y As Double
        Public Z As Double
        Public C As Byte
        Public I As UShort
        Public R As Byte
        Public G As Byte
        Public B As Byte
    End Structure

    Private _PntLst As New List(Of LidarPoint)
    Private _CurPnt As New LidarPoint
    Private _ErrMsg As String = ""

    ''' <summary>Write the intensity of each point (else 0 is written).</summary>
    Public Property HasIntensity As Boolean = False
    ''' <summary>Write the colour of each point (point format 2).</summary>
    Public Property HasColor As Boolean = False
    ''' <summary>Kept for the callers that turn command-line echo off; this class writes no messages itself.</summary>
    Public Property CommandEcho As Boolean = True

    Public ReadOnly Property ErrorMessage As String
        Get
            Return _ErrMsg
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return _PntLst.Count
        End Get
    End Property

    Public Sub SetPoint(ByVal Easting As Double, ByVal Northing As Double, ByVal Elevation As Double)
        _CurPnt.X = Easting
        _CurPnt.Y = Northing
        _CurPnt.Z = Elevation
    End Sub

    Public Sub SetElevation(ByVal Elevation As Double)
        _CurPnt.Z = Elevation
    End Sub

    Public Sub SetClass(ByVal ClsVal As Integer)
        _CurPnt.C = CByte(ClsVal And 255)
    End Sub

    Public Sub SetIntensity(ByVal IntVal As Integer)
        _CurPnt.I = CUShort(Math.Max(0, Math.Min(65535, IntVal)))
    End Sub

    Public Sub SetColor(ByVal ColVal As System.Drawing.Color)
        SetColor(ColVal.R, ColVal.G, ColVal.B)
    End Sub

    Public Sub SetColor(ByVal RedVal As Byte, ByVal GrnVal As Byte, ByVal BluVal As Byte)
        _CurPnt.R = RedVal
        _CurPnt.G = GrnVal
        _CurPnt.B = BluVal
    End Sub

    ''' <summary>Adds the point as set so far.</summary>
    Public Sub AddPoint()
        _PntLst.Add(_CurPnt)
    End Sub

    ''' <summary>Drops every point added; nothing is written.</summary>
    Public Sub Abort()
        _PntLst.Clear()
        _CurPnt = New LidarPoint
    End Sub

    ''' <summary>Writes every point added to FilNam; False (and ErrorMessage) when LASzip refuses the file.</summary>
    Public Function SaveAs(ByVal FilNam As String) As Boolean
        Dim LasWrt As New LASzip.Net.laszip
        LasWrt.clean()
        With LasWrt.header
            .version_major = 1
            .version_minor = 2
            .point_data_format = CByte(If(HasColor, 2, 0))
            .point_data_record_length = CUShort(If(HasColor, 26, 20))
            Dim SwTxt As Byte() = System.Text.Encoding.ASCII.GetBytes("TorneTix")
            Array.Copy(SwTxt, .generating_software, SwTxt.Length)
            .file_creation_year = CUShort(Date.Today.Year)
            .file_creation_day = CUShort(Date.Today.DayOfYear - 1)
            .number_of_point_records = CUInt(_PntLst.Count)
            .number_of_points_by_return(0) = CUInt(_PntLst.Count)
            If _PntLst.Count > 0 Then
                .min_x = _PntLst.Min(Function(P) P.X) : .max_x = _PntLst.Max(Function(P) P.X)
                .min_y = _PntLst.Min(Function(P) P.Y) : .max_y = _PntLst.Max(Function(P) P.Y)
                .min_z = _PntLst.Min(Function(P) P.Z) : .max_z = _PntLst.Max(Function(P) P.Z)
            End If
            ' each axis keeps ten significant digits of its largest coordinate (millimetres in the millions, 1e-7 for
            ' degrees), coarser only where its span would not fit the 32-bit records; offsets are the minimums rounded down
            Dim SclOf As Func(Of Double, Double, Double) = Function(MinVal, MaxVal) Math.Max(10 ^ (Math.Floor(Math.Log10(Math.Max(Math.Max(Math.Abs(MinVal), Math.Abs(MaxVal)), 1.0))) - 9), 10 ^ Math.Ceiling(Math.Log10(Math.Max(MaxVal - MinVal, 1.0) / 1000000000.0)))
            .x_scale_factor = SclOf(.min_x, .max_x) : .y_scale_factor = SclOf(.min_y, .max_y) : .z_scale_factor = SclOf(.min_z, .max_z)
            .x_offset = Math.Floor(.min_x / (.x_scale_factor * 1000000.0)) * .x_scale_factor * 1000000.0
            .y_offset = Math.Floor(.min_y / (.y_scale_factor * 1000000.0)) * .y_scale_factor * 1000000.0
            .z_offset = Math.Floor(.min_z / (.z_scale_factor * 1000000.0)) * .z_scale_factor * 1000000.0
        End With
        If LasWrt.open_writer(FilNam, False) <> 0 Then
            _ErrMsg = LasWrt.get_error()
            Return False
        End If
        Dim CrdArr(2) As Double
        For Each LidPnt As LidarPoint In _PntLst
            CrdArr(0) = LidPnt.X : CrdArr(1) = LidPnt.Y : CrdArr(2) = LidPnt.Z
            LasWrt.set_coordinates(CrdArr)
            With LasWrt.point
                .classification = CByte(LidPnt.C And 31)
                .intensity = If(HasIntensity, LidPnt.I, 0US)
                .return_number = 1
                .number_of_returns = 1
                If HasColor Then
                    .rgb(0) = CUShort(LidPnt.R * 257)
                    .rgb(1) = CUShort(LidPnt.G * 257)
                    .rgb(2) = CUShort(LidPnt.B * 257)
                End If
            End With
            If LasWrt.write_point() <> 0 Then
                _ErrMsg = LasWrt.get_error()
                LasWrt.close_writer()
                Return False
            End If
        Next
        LasWrt.close_writer()
        _ErrMsg = ""
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _PntLst.Clear()
        GC.SuppressFinalize(Me)
    End Sub

End Class
