'   Copies a lidar file into another through LidarReader and LidarWriter: every point with its class, intensity
'   and colour. LidarWriter does not ask LASzip to compress, so a .laz target gets plain point records; a target
'   LASzip can't write leaves False returned.

Public Class LidarConverter

    Public Shared Function ProcessFile(ByVal SrcFil As String, ByVal TarFil As String) As Boolean
        Using LidRdr As New LidarReader
            If Not LidRdr.Open(SrcFil) Then Return False
            Using LidWrt As New LidarWriter
                LidWrt.HasIntensity = True
                LidWrt.HasColor = True
                Dim PntCnt As UInteger = LidRdr.PointCount
                For PntIdx As UInteger = 1 To PntCnt
                    LidRdr.GetPoint()
                    LidWrt.SetPoint(LidRdr.Easting, LidRdr.Northing, LidRdr.Elevation)
                    LidWrt.SetClass(LidRdr.Classification)
                    LidWrt.SetIntensity(LidRdr.Intensity)
                    LidWrt.SetColor(LidRdr.Color)
                    LidWrt.AddPoint()
                Next
                LidRdr.Close()
                Return LidWrt.SaveAs(TarFil)
            End Using
        End Using
    End Function

End Class
