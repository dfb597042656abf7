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

        ''' <summary>Saves by the file's extension; JPEG takes Quality (0..100). Written through a file stream, so the name is read as every other file name is.</summary>
        Public Shared Sub SaveAs(ByVal Bmp As Bitmap, ByVal FilNam As String, ByVal Quality As Integer)
            Dim Ext As String = Path.GetExtension(FilNam).ToLowerInvariant
            Using Fst As New FileStream(FilNam, FileMode.Create, FileAccess.Write)
                Select Case Ext
                    Case ".jpg", ".jpeg"
                        Dim Enc As ImageCodecInfo = ImageCodecInfo.GetImageEncoders.FirstOrDefault(Function(c) c.FormatID = ImageFormat.Jpeg.Guid)
                        If Enc Is Nothing Then Bmp.Save(Fst, ImageFormat.Jpeg) : Return
                        Using Prm As New EncoderParameters(1)
                            Prm.Param(0) = New EncoderParameter(Encoder.Quality, CLng(Math.Max(0, Math.Min(100, Quality))))
                            Bmp.Save(Fst, Enc, Prm)
                        End Using
                    Case ".bmp" : Bmp.Save(Fst, ImageFormat.Bmp)
                    Case ".gif" : Bmp.Save(Fst, ImageFormat.Gif)
                    Case ".tif", ".tiff" : Bmp.Save(Fst, ImageFormat.Tiff)
                    Case Else : Bmp.Save(Fst, ImageFormat.Png)
                End Select
            End Using
        End Sub

        ' EXIF GPS rationals: three (numerator, denominator) pairs of unsigned 32-bit values.
        Private Shared Function Rationals(ByVal Val As Byte()) As List(Of Double)
            Dim RetLst As New List(Of Double)
            For Off As Integer = 0 To Val.Length - 8 Step 8
                Dim Den As UInteger = BitConverter.ToUInt32(Val, Off + 4)
                RetLst.Add(If(Den = 0, 0.0, BitConverter.ToUInt32(Val, Off) / CDbl(Den)))
            Next
            Return RetLst
        End Function

        ''' <summary>The photo's GPS position (degrees, south and west negative), altitude and orientation; zeros when absent.</summary>
        Public Shared Function GetGeoInfo(ByVal FilNam As String) As ImageInfo
            Dim Nfo As New ImageInfo
            ' The tags as the image codec gives them; a codec that gives none (Mono's) leaves the file's own EXIF block.
            Dim Tags As Dictionary(Of Integer, Byte()) = Nothing
            Using Img As Bitmap = LoadByStream(FilNam)
                If Img.PropertyIdList.Length > 0 Then Tags = Img.PropertyIdList.Distinct.ToDictionary(Function(id) id, Function(id) Img.GetPropertyItem(id).Value)
            End Using
            If Tags Is Nothing Then Tags = ExifTags(File.ReadAllBytes(FilNam))
            Dim Dms As Func(Of Integer, Double) = Function(id)
                                                      Dim Lst As List(Of Double) = Rationals(Tags(id))
                                                      Return If(Lst.Count > 0, Lst(0), 0) + If(Lst.Count > 1, Lst(1) / 60.0, 0) + If(Lst.Count > 2, Lst(2) / 3600.0, 0)
                                                  End Function
            If Tags.ContainsKey(&H2) Then Nfo.LatVal = Dms(&H2)
            If Tags.ContainsKey(&H1) AndAlso Convert.ToChar(Tags(&H1)(0)) = "S"c Then Nfo.LatVal = -Nfo.LatVal
            If Tags.ContainsKey(&H4) Then Nfo.LngVal = Dms(&H4)
            If Tags.ContainsKey(&H3) AndAlso Convert.ToChar(Tags(&H3)(0)) = "W"c Then Nfo.LngVal = -Nfo.LngVal
            If Tags.ContainsKey(&H6) Then
                Dim Alt As List(Of Double) = Rationals(Tags(&H6))
                If Alt.Count > 0 Then Nfo.AltVal = Alt(0)
                If Tags.ContainsKey(&H5) AndAlso Tags(&H5)(0) = 1 Then Nfo.AltVal = -Nfo.AltVal
            End If
            If Tags.ContainsKey(&H112) Then Nfo.CamOri = BitConverter.ToUInt16(Tags(&H112), 0)
            Return Nfo
        End Function

        ''' <summary>
        ''' The EXIF tags of a JPEG (its APP1 "Exif" block) or TIFF file: the first directory's and the GPS directory's
        ''' values by tag id, as the codec's property items hold them (GPS ids 0..31 and the first directory's own).
        ''' </summary>
        Private Shared Function ExifTags(ByVal Byt As Byte()) As Dictionary(Of Integer, Byte())
            Dim Tags As New Dictionary(Of Integer, Byte())
            Dim Tif As Integer = -1
            If Byt.Length > 4 AndAlso Byt(0) = &HFF AndAlso Byt(1) = &HD8 Then
                Dim Pos As Integer = 2
                Do While Pos + 4 <= Byt.Length AndAlso Byt(Pos) = &HFF
                    Dim Mrk As Byte = Byt(Pos + 1)
                    Dim Len As Integer = Byt(Pos + 2) * 256 + Byt(Pos + 3)
                    If Mrk = &HE1 AndAlso Pos + 10 <= Byt.Length AndAlso Text.Encoding.ASCII.GetString(Byt, Pos + 4, 4) = "Exif" Then Tif = Pos + 10 : Exit Do
                    If Mrk = &HDA Then Exit Do
                    Pos += 2 + Len
                Loop
            ElseIf Byt.Length > 8 AndAlso (Byt(0) = &H49 OrElse Byt(0) = &H4D) AndAlso Byt(1) = Byt(0) Then
                Tif = 0
            End If
            If Tif < 0 OrElse Tif + 8 > Byt.Length Then Return Tags
            Dim Big As Boolean = Byt(Tif) = &H4D
            Dim U16 As Func(Of Integer, Integer) = Function(o) If(Big, Byt(Tif + o) * 256 + Byt(Tif + o + 1), Byt(Tif + o) + Byt(Tif + o + 1) * 256)
            Dim U32 As Func(Of Integer, Long) = Function(o) If(Big, (CLng(U16(o)) << 16) + U16(o + 2), (CLng(U16(o + 2)) << 16) + U16(o))
            Dim Sizes As Integer() = {0, 1, 1, 2, 4, 8, 1, 1, 2, 4, 8, 4, 8}
            Dim ReadDir As Action(Of Long, Boolean) = Nothing
            ReadDir = Sub(DirOff As Long, Gps As Boolean)
                          If DirOff <= 0 OrElse Tif + DirOff + 2 > Byt.Length Then Return
                          Dim Cnt As Integer = U16(CInt(DirOff))
                          For Idx As Integer = 0 To Cnt - 1
                              Dim Ent As Integer = CInt(DirOff) + 2 + Idx * 12
                              If Tif + Ent + 12 > Byt.Length Then Return
                              Dim Tag As Integer = U16(Ent), Typ As Integer = U16(Ent + 2)
                              Dim Num As Long = U32(Ent + 4)
                              Dim Siz As Long = If(Typ > 0 AndAlso Typ < Sizes.Length, Sizes(Typ), 1) * Num
                              Dim Off As Long = If(Siz <= 4, Ent + 8, U32(Ent + 8))
                              If Tif + Off + Siz > Byt.Length Then Continue For
                              Dim Val(CInt(Siz) - 1) As Byte
                              Array.Copy(Byt, CInt(Tif + Off), Val, 0, CInt(Siz))
                              ' Values are handed on little-endian, as the codec gives them.
                              If Big AndAlso (Typ = 3 OrElse Typ = 4 OrElse Typ = 5) Then
                                  Dim Wid As Integer = If(Typ = 3, 2, 4)
                                  For Pos As Integer = 0 To Val.Length - Wid Step Wid : Array.Reverse(Val, Pos, Wid) : Next
                              End If
                              If Not Gps AndAlso Tag = &H8825 Then ReadDir(U32(Ent + 8), True) Else Tags(Tag) = Val
                          Next
                      End Sub
            ReadDir(U32(4), False)
            Return Tags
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
