Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

'   Reads a lidar (LAS) file point by point through LASzip: Open, then GetPoint once for each of PointCount
'   points; the current point's values are in Easting, Northing, Elevation, Classification, Intensity and Color.
'   A file LASzip refuses (missing, not LAS, compressed) makes Open return False.

Public Class LidarReader
    Implements IDisposable

    Private _LasRdr As LASzip.Net.laszip = Nothing
    Private _FilNam As String = ""
    Private _IsOpen As Boolean = False
    Private _CrdArr(2) As Double
    Private _ClsVal As Byte = 0
    Private _IntVal As UShort = 0
    Private _ColVal As System.Drawing.Color = System.Drawing.Color.Black
    Private _ErrMsg As String = ""

    ''' <summary>Opens the file; False when LASzip refuses it (ErrorMessage says why).</summary>
    Public Function Open(ByVal FilNam As String) As Boolean
        Close()
        _FilNam = FilNam
        _LasRdr = New LASzip.Net.laszip
        Dim IsCmp As Boolean = False
        If _LasRdr.open_reader(FilNam, IsCmp) <> 0 Then
            _ErrMsg = _LasRdr.get_error()
            _LasRdr = Nothing
            Return False
        End If
        _ErrMsg = ""
        _IsOpen = True
        Return True
    End Function

    ''' <summary>Starts again at the first point.</summary>
    Public Sub Rewind()
        If _IsOpen Then
            Open(_FilNam)
        End If
    End Sub

    Public Sub Close()
        If _IsOpen AndAlso _LasRdr IsNot Nothing Then _LasRdr.close_reader()
        _IsOpen = False
        _LasRdr = Nothing
    End Sub

    Public ReadOnly Property ErrorMessage As String
        Get
            Return _ErrMsg
        End Get
    End Property

    ''' <summary>The number of point records; the 1.4 extended count when the legacy count is 0.</summary>
    Public ReadOnly Property PointCount As UInteger
        Get
            If Not _IsOpen Then Return 0
            Dim PntCnt As ULong = _LasRdr.header.number_of_point_records
            If PntCnt = 0 Then PntCnt = _LasRdr.header.extended_number_of_point_records
            Return CUInt(Math.Min(PntCnt, CULng(UInteger.MaxValue)))
        End Get
    End Property

    ''' <summary>The box of the header's minimum and maximum corners.</summary>
    Public ReadOnly Property Extents As Extents3d
        Get
            If Not _IsOpen Then Return New Extents3d
            With _LasRdr.header
                Return New Extents3d(New Point3d(.min_x, .min_y, .min_z), New Point3d(.max_x, .max_y, .max_z))
            End With
        End Get
    End Property

    ''' <summary>The LAS version of the file, e.g. 1.2.</summary>
    Public ReadOnly Property Version As Version
        Get
            If Not _IsOpen Then Return New Version(0, 0)
            Return New Version(_LasRdr.header.version_major, _LasRdr.header.version_minor)
        End Get
    End Property

    ''' <summary>The header's file source id, the flight line the file was taken from.</summary>
    Public ReadOnly Property Flight As String
        Get
            If Not _IsOpen Then Return ""
            Return _LasRdr.header.file_source_ID.ToString
        End Get
    End Property

    ''' <summary>Reads the next point; past the last one the values stay those of the last point.</summary>
    Public Sub GetPoint()
        If Not _IsOpen Then Exit Sub
        If _LasRdr.read_point() <> 0 Then Exit Sub
        _LasRdr.get_coordinates(_CrdArr)
        With _LasRdr.point
            _ClsVal = If(_LasRdr.header.point_data_format > 5, .extended_classification, .classification)
            _IntVal = .intensity
            _ColVal = System.Drawing.Color.FromArgb(255, .rgb(0) \ 256, .rgb(1) \ 256, .rgb(2) \ 256)
        End With
    End Sub

    ''' <summary>Reads the next point and returns it as a cloud record.</summary>
    Public Function GetRecord() As CloudSupport.CloudPoint
        GetPoint()
        Dim RetRec As New CloudSupport.CloudPoint(_ClsVal, _CrdArr(1), _CrdArr(0), _CrdArr(2))
        RetRec.I = CShort(Math.Min(CInt(_IntVal), CInt(Short.MaxValue)))
        RetRec.R = _ColVal.R
        RetRec.G = _ColVal.G
        RetRec.B = _ColVal.B
        Return RetRec
    End Function

    Public ReadOnly Property Easting As Double
        Get
            Return _CrdArr(0)
        End Get
    End Property

    Public ReadOnly Property Northing As Double
        Get
            Return _CrdArr(1)
        End Get
    End Property

    Public ReadOnly Property Elevation As Double
        Get
            Return _CrdArr(2)
        End Get
    End Property

    Public ReadOnly Property Classification As Byte
        Get
            Return _ClsVal
        End Get
    End Property

    Public ReadOnly Property Intensity As UShort
        Get
            Return _IntVal
        End Get
    End Property

    ''' <summary>The point's colour, 16-bit channels brought down to 8 bits.</summary>
    Public ReadOnly Property Color As System.Drawing.Color
        Get
            Return _ColVal
        End Get
    End Property

    ''' <summary>Every point of the file, from the first; the reader is left at the end.</summary>
    Public ReadOnly Property AllPointCoords As List(Of Point3d)
        Get
            Dim RetLst As New List(Of Point3d)
            If Not _IsOpen Then Return RetLst
            Rewind()
            Dim PntCnt As UInteger = PointCount
            For PntIdx As UInteger = 1 To PntCnt
                GetPoint()
                RetLst.Add(New Point3d(_CrdArr(0), _CrdArr(1), _CrdArr(2)))
            Next
            Return RetLst
        End Get
    End Property

    ''' <summary>The class of every point of the file, in the order of AllPointCoords.</summary>
    Public ReadOnly Property AllPointClass As List(Of Integer)
        Get
            Dim RetLst As New List(Of Integer)
            If Not _IsOpen Then Return RetLst
            Rewind()
            Dim PntCnt As UInteger = PointCount
            For PntIdx As UInteger = 1 To PntCnt
                GetPoint()
                RetLst.Add(_ClsVal)
            Next
            Return RetLst
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
        GC.SuppressFinalize(Me)
    End Sub

End Class
