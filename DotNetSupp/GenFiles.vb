Imports System.Drawing.Imaging
Imports System.IO
Imports System.IO.Compression

Namespace DotNetSupp

    ''' <summary>Zip archives through System.IO.Compression.</summary>
    Public Module GenCompression

        ''' <summary>Zips the folder's contents (or the single file) into ZipFil, replacing it.</summary>
        Public Sub CompressZip(ByVal SrcPth As String, ByVal ZipFil As String)
            If File.Exists(ZipFil) Then File.Delete(ZipFil)
            If Directory.Exists(SrcPth) Then
                ZipFile.CreateFromDirectory(SrcPth, ZipFil, CompressionLevel.Optimal, False)
            Else
                Using Arc As ZipArchive = ZipFile.Open(ZipFil, ZipArchiveMode.Create)
                    Arc.CreateEntryFromFile(SrcPth, Path.GetFileName(SrcPth))
                End Using
            End If
        End Sub

        ''' <summary>Extracts every entry into the folder (made when missing), replacing files of the same name.</summary>
        Public Sub DecompressZip(ByVal ZipFil As String, ByVal DstDir As String)
            Directory.CreateDirectory(DstDir)
            Using Arc As ZipArchive = ZipFile.OpenRead(ZipFil)
                For Each Ent As ZipArchiveEntry In Arc.Entries
                    Dim DstFil As String = Path.GetFullPath(Path.Combine(DstDir, Ent.FullName))
                    If Not DstFil.StartsWith(Path.GetFullPath(DstDir), StringComparison.Ordinal) Then Continue For
                    If Ent.Name.Length = 0 Then
                        Directory.CreateDirectory(DstFil)
                    Else
                        Directory.CreateDirectory(Path.GetDirectoryName(DstFil))
                        Ent.ExtractToFile(DstFil, True)
                    End If
                Next
            End Using
        End Sub

        ''' <summary>Extracts the one entry named EntNam (any folder, any case) into DstDir; nothing when it is absent.</summary>
        Public Sub DecompressFile(ByVal ZipFil As String, ByVal EntNam As String, ByVal DstDir As String)
            If String.IsNullOrEmpty(ZipFil) OrElse Not File.Exists(ZipFil) Then Return
            Directory.CreateDirectory(DstDir)
            Using Arc As ZipArchive = ZipFile.OpenRead(ZipFil)
                For Each Ent As ZipArchiveEntry In Arc.Entries
                    If String.Equals(Ent.Name, EntNam, StringComparison.OrdinalIgnoreCase) Then
                        Ent.ExtractToFile(Path.Combine(DstDir, Ent.Name), True)
                        Return
                    End If
                Next
            End Using
        End Sub

    End Module

    ''' <summary>Image helpers (a class: see GenInteger; its ToDouble must not be an unqualified name).</summary>
    Public NotInheritable Class GenImage

        ''' <summary>What GetGeoInfo reads from a photo's EXIF: position in degrees, altitude, camera orientation (1..8).</summary>
        Public Class ImageInfo
            Public Property LatVal As Double
            Public Property LngVal As Double
            Public Property AltVal As Double
            Public Property CamOri As Integer = 1
        End Class

        Private Sub New()
        End Sub

        ''' <summary>The image loaded through a memory copy, so the file is not kept locked.</summary>
        Public Shared Function LoadByStream(ByVal FilNam As String) As Bitmap
            Dim Byt() As Byte = File.ReadAllBytes(FilNam)
            Using Mst As New MemoryStream(Byt)
                Using Img As Image = Image.FromStream(Mst)
                    Return New Bitmap(Img)
                End Using
            End Using
        End Function

        ''' <summary>The image as BMP bytes in Base64 (for a data: URL).</summary>
        Public Shared Function ToBase64(ByVal Bmp As Bitmap) As String
            Using Mst As New MemoryStream
                Bmp.Save(Mst, ImageFormat.Bmp)
                Return Convert.ToBase64String(Mst.ToArray)
            End Using
        End Function

        ''' <summary>The little-endian double at byte Offset of the property's value.</summary>
        Public Shared Function ToDouble(ByVal Prp As PropertyItem, ByVal Offset As Integer) As Double
            If Prp Is Nothing OrElse Prp.Value Is Nothing OrElse Offset + 8 > Prp.Value.Length Then Return 0.0
            Return BitConverter.ToDouble(Prp.Value, Offset)
        End Function

        ''' <summary>Every double of the property's value.</summary>
        Public Shared Function ToDoubleList(ByVal Prp As PropertyItem) As List(Of Double)
            Dim RetLst As New List(Of Double)
            If Prp Is Nothing OrElse Prp.Value Is Nothing Then Return RetLst
            For Off As Integer = 0 To Prp.Value.Length - 8 Step 8
                RetLst.Add(BitConverter.ToDouble(Prp.Value, Off))
            Next
            Return RetLst
        End Function

        ''' <summary>Saves by the file's extension; JPEG takes Quality (0..100).</summary>
        Public Shared Sub SaveAs(ByVal Bmp As Bitmap, ByVal FilNam As String, ByVal Quality As Integer)
            Dim Ext As String = Path.GetExtension(FilNam).ToLowerInvariant
            Select Case Ext
                Case ".jpg", ".jpeg"
                    Dim Enc As ImageCodecInfo = ImageCodecInfo.GetImageEncoders.FirstOrDefault(Function(c) c.FormatID = ImageFormat.Jpeg.Guid)
                    If Enc Is Nothing Then Bmp.Save(FilNam, ImageFormat.Jpeg) : Return
                    Using Prm As New EncoderParameters(1)
                        Prm.Param(0) = New EncoderParameter(Encoder.Quality, CLng(Math.Max(0, Math.Min(100, Quality))))
                        Bmp.Save(FilNam, Enc, Prm)
                    End Using
                Case ".png" : Bmp.Save(FilNam, ImageFormat.Png)
                Case ".bmp" : Bmp.Save(FilNam, ImageFormat.Bmp)
                Case ".gif" : Bmp.Save(FilNam, ImageFormat.Gif)
                Case ".tif", ".tiff" : Bmp.Save(FilNam, ImageFormat.Tiff)
                Case Else : Bmp.Save(FilNam)
            End Select
        End Sub

        ' EXIF GPS rationals: three (numerator, denominator) pairs of unsigned 32-bit values.
        Private Shared Function Rationals(ByVal Prp As PropertyItem) As List(Of Double)
            Dim RetLst As New List(Of Double)
            For Off As Integer = 0 To Prp.Value.Length - 8 Step 8
                Dim Den As UInteger = BitConverter.ToUInt32(Prp.Value, Off + 4)
                RetLst.Add(If(Den = 0, 0.0, BitConverter.ToUInt32(Prp.Value, Off) / CDbl(Den)))
            Next
            Return RetLst
        End Function

        ''' <summary>The photo's GPS position (degrees, south and west negative), altitude and orientation; zeros when absent.</summary>
        Public Shared Function GetGeoInfo(ByVal FilNam As String) As ImageInfo
            Dim Nfo As New ImageInfo
            Using Img As Bitmap = LoadByStream(FilNam)
                Dim Ids As List(Of Integer) = Img.PropertyIdList.ToList
                Dim Dms As Func(Of Integer, Double) = Function(id)
                                                          Dim Lst As List(Of Double) = Rationals(Img.GetPropertyItem(id))
                                                          Return If(Lst.Count > 0, Lst(0), 0) + If(Lst.Count > 1, Lst(1) / 60.0, 0) + If(Lst.Count > 2, Lst(2) / 3600.0, 0)
                                                      End Function
                If Ids.Contains(&H2) Then Nfo.LatVal = Dms(&H2)
                If Ids.Contains(&H1) AndAlso Convert.ToChar(Img.GetPropertyItem(&H1).Value(0)) = "S"c Then Nfo.LatVal = -Nfo.LatVal
                If Ids.Contains(&H4) Then Nfo.LngVal = Dms(&H4)
                If Ids.Contains(&H3) AndAlso Convert.ToChar(Img.GetPropertyItem(&H3).Value(0)) = "W"c Then Nfo.LngVal = -Nfo.LngVal
                If Ids.Contains(&H6) Then
                    Dim Alt As List(Of Double) = Rationals(Img.GetPropertyItem(&H6))
                    If Alt.Count > 0 Then Nfo.AltVal = Alt(0)
                    If Ids.Contains(&H5) AndAlso Img.GetPropertyItem(&H5).Value(0) = 1 Then Nfo.AltVal = -Nfo.AltVal
                End If
                If Ids.Contains(&H112) Then Nfo.CamOri = BitConverter.ToUInt16(Img.GetPropertyItem(&H112).Value, 0)
            End Using
            Return Nfo
        End Function

    End Class

    ''' <summary>Spreadsheet naming helpers.</summary>
    Public Module GenExcelFunc

        ''' <summary>The column's letters for a 1-based column number (1 = "A", 27 = "AA").</summary>
        Public Function ColumnLetter(ByVal ColNum As Integer) As String
            Dim Res As String = ""
            Dim Num As Integer = ColNum
            Do While Num > 0
                Dim Rmd As Integer = (Num - 1) Mod 26
                Res = ChrW(65 + Rmd) & Res
                Num = (Num - 1) \ 26
            Loop
            Return Res
        End Function

        ''' <summary>A cell reference such as "AB12" as (row, 1-based column): (12, 28).</summary>
        Public Function ExcelRowCol(ByVal CelRef As String) As GenInteger.IntegerPair
            Dim ColNum As Integer = 0
            Dim RowTxt As String = ""
            For Each Chr As Char In If(CelRef, "").Trim.ToUpperInvariant
                If Chr >= "A"c AndAlso Chr <= "Z"c Then
                    ColNum = ColNum * 26 + (AscW(Chr) - 64)
                ElseIf Char.IsDigit(Chr) Then
                    RowTxt &= Chr
                End If
            Next
            Return New GenInteger.IntegerPair(GenStrings.ToInteger(RowTxt), ColNum)
        End Function

        ''' <summary>Ends Excel processes left running without a window (automation leftovers); none exist off Windows.</summary>
        Public Sub ExcelKillDead()
            For Each Prc As Process In Process.GetProcessesByName("EXCEL")
                Try
                    If Prc.MainWindowHandle = IntPtr.Zero Then Prc.Kill()
                Catch
                End Try
            Next
        End Sub

    End Module

End Namespace
