Imports DotNetSupp
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Palette: reads the GPS receiver on a port (NMEA GGA sentences) and keeps the last fix, moved
''' into the drawing's system, in AppLstGps (which LGP sends to a point prompt).
''' </summary>
Public Class PrjGpsTrack

    Private GpsPrt As GpsDevice.GpsPort = Nothing
    Private WithEvents GpsTim As New Timer With {.Interval = 1000}

    ''' <summary>
    ''' Latitude/longitude/altitude of a $xxGGA sentence with a fix; False for anything else.
    ''' </summary>
    Public Shared Function ParseGga(NmeStr As String, ByRef GeoPnt As Point3d) As Boolean
        ParseGga = False
        If NmeStr Is Nothing OrElse Not NmeStr.StartsWith("$") OrElse NmeStr.Length < 7 OrElse NmeStr.Substring(3, 3) <> "GGA" Then Exit Function
        Dim FldLst() As String = NmeStr.Split("*"c)(0).Split(","c)
        If FldLst.Length < 10 OrElse FldLst(6) = "" OrElse FldLst(6) = "0" OrElse FldLst(2) = "" OrElse FldLst(4) = "" Then Exit Function
        ' ddmm.mmmm and dddmm.mmmm
        Dim LatRaw As Double = GenStrings.ToDouble(FldLst(2)), LonRaw As Double = GenStrings.ToDouble(FldLst(4))
        Dim LatVal As Double = Math.Floor(LatRaw / 100) + (LatRaw - Math.Floor(LatRaw / 100) * 100) / 60.0
        Dim LonVal As Double = Math.Floor(LonRaw / 100) + (LonRaw - Math.Floor(LonRaw / 100) * 100) / 60.0
        If FldLst(3) = "S" Then LatVal = -LatVal
        If FldLst(5) = "W" Then LonVal = -LonVal
        GeoPnt = New Point3d(LonVal, LatVal, GenStrings.ToDouble(FldLst(9)))
        ParseGga = True
    End Function

    ''' <summary>
    ''' Reads sentences up to the next fix; True when AppLstGps was set.
    ''' </summary>
    Public Function ReadNext() As Boolean
        ReadNext = False
        If GpsPrt Is Nothing OrElse Not GpsPrt.IsOpen Then Exit Function
        Do
            Dim NmeStr As String = GpsPrt.ReadLine
            If NmeStr Is Nothing Then GpsStp_Click(Nothing, Nothing) : Exit Function
            Dim GeoPnt As Point3d
            If ParseGga(NmeStr, GeoPnt) Then
                AppLstGps = Project.FromLatLon(GeoPnt)
                GpsPos.Text = GeoPnt.Y.ToString("F7") & ", " & GeoPnt.X.ToString("F7") & vbCrLf & AppLstGps.X.ToString("F3") & ", " & AppLstGps.Y.ToString("F3") & ", " & AppLstGps.Z.ToString("F3")
                Return True
            End If
        Loop
    End Function

    Private Sub GpsStr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GpsStr.Click
        Try
            GpsPrt = New GpsDevice.GpsPort(PrtNam.Text)
            GpsPrt.Open()
            GenRegistry.RegPutValue(AppSupport.AppKey, "PrjGpsTrk", "PrtNam", PrtNam.Text)
            GpsTim.Start()
        Catch ex As Exception
            GpsPrt = Nothing
            GpsPos.Text = ex.Message
        End Try
    End Sub

    Private Sub GpsStp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GpsStp.Click
        GpsTim.Stop()
        If GpsPrt IsNot Nothing Then GpsPrt.Close()
        GpsPrt = Nothing
    End Sub

    Private Sub GpsTim_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GpsTim.Tick
        ReadNext()
    End Sub

    Private Sub PrjGpsTrack_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PrtNam.Text = GenRegistry.RegGetValue(AppSupport.AppKey, "PrjGpsTrk", "PrtNam", "")
    End Sub

End Class
