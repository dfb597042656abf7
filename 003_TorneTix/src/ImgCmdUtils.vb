' Implements image commands for an AutoCAD drawing: placing geotagged photos at their GPS position
' as multileader block content, writing a block's position and heading back into its linked
' photo's GPS tags, resampling raster images to a lower resolution, and reading, writing and
' drawing world files. ReadWorldParms supplies the six world-file values needed by every
' WorldCommand option except Make. It takes them from a world file beside the image, or else from
' GeoTIFF tags inside it. GpsUpdate sets tags through PropItemPost and saves the bitmap. It then
' calls ExifWrite, which uses ExifIfd to build an EXIF segment, but only when the saved JPEG lacks
' one. GeoInsert, GpsUpdate, Resolution and the Insert and Tiles options each commit a single
' transaction after their loop over the chosen items.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports DotNetSupp.GenDouble
Imports DotNetSupp.GenImage
Imports DotNetSupp.GenInteger
Imports DotNetSupp.GenMath
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenSystem
Imports SupExtBlockRec
Imports SupExtDatabase
Imports SupExtEditor
Imports SupExtMath
Imports SupExtPoint3d
Imports SupExtRasterRef
Imports MsgBox = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Module ImgCmdUtils

    ''' <summary>
    ''' Sets one property item of PrcBmp from a text value, encoding it by the item's EXIF type as
    ''' byte digits, null-terminated ASCII or rationals. An item already in the bitmap keeps its
    ''' existing type. A missing item is created only when AddAbs is True, with type PrpTyp and a
    ''' zeroed value of PrpLen bytes. So with AddAbs False, only tags the photo already has are
    ''' changed. Items of other types leave the bitmap unchanged, as does a missing item with AddAbs
    ''' False.
    ''' </summary>
    Private Sub PropItemPost(ByRef PrcBmp As Bitmap,
                             ByVal PrpIdx As Integer,
                             ByVal PrpTyp As Integer,
                             ByVal PrpLen As Integer,
                             ByVal SetVal As String,
                             Optional ByVal AddAbs As Boolean = True)

        Dim PrcFlg As Boolean = False
        Dim ObjFlg As Object = Nothing
        Dim PrpItm As Imaging.PropertyItem = Nothing

        ' Linear search by tag id: the first match wins, and PrcFlg records that it was found.
        For Each ObjFlg In PrcBmp.PropertyItems
            Dim PrpCur As Imaging.PropertyItem = TryCast(ObjFlg, Imaging.PropertyItem)
            If PrpCur.Id = PrpIdx Then
                PrpItm = PrpCur
                PrcFlg = True
                Exit For
            End If
        Next

        If PrcFlg = False And AddAbs = True Then
            Dim PrpCon As Reflection.ConstructorInfo
            ' PropertyItem has no public constructor, so its hidden parameterless one is called
            ' through reflection to make a blank item.
            PrpCon = GetType(Imaging.PropertyItem).GetConstructor(Reflection.BindingFlags.Instance Or
                                                                  Reflection.BindingFlags.Public Or
                                                                  Reflection.BindingFlags.NonPublic, Nothing, Type.EmptyTypes, Nothing)
            PrpItm = CType(PrpCon.Invoke(Nothing), Imaging.PropertyItem)
            PrpItm.Id = PrpIdx
            PrpItm.Type = CType(PrpTyp, Short)
            PrpItm.Len = PrpLen
            ' Placeholder value sized to PrpLen; each branch below replaces it with its own
            ' encoding.
            Dim PrpVal(PrpItm.Len - 1) As Byte
            PrpItm.Value = PrpVal
        End If

        If PrpItm IsNot Nothing Then
            Select Case PrpItm.Type

                Case 1   'BYTE
                    Dim SetLcl As String = SetVal.Replace(".", "")
                    Dim SetBvl(SetLcl.Length - 1) As Byte : For NdxCur As Integer = 0 To SetLcl.Length - 1
                        SetBvl(NdxCur) = CByte(SetLcl.Substring(NdxCur, 1))
                    Next : PrpItm.Value = SetBvl : PrcBmp.SetPropertyItem(PrpItm)

                Case 2   'STR[]
                    ' The terminating null is part of the value, so "WGS-84" gives 7 bytes and "N"
                    ' gives 2, matching the lengths GpsUpdate passes.
                    Dim SetLcl As Byte() = Text.Encoding.ASCII.GetBytes(SetVal + vbNullChar)
                    PrpItm.Value = SetLcl : PrcBmp.SetPropertyItem(PrpItm)

                Case 5   'RATIONAL
                    Select Case PrpItm.Id
                        Case 2, 4, 7 'GPSLAT/GPSLON
                            ' Splits the absolute value into degrees, minutes and seconds, written
                            ' as three rationals: degrees/1, minutes/1 and seconds×100/100. For
                            ' -33.5125: 33, then 0.5125×60 = 30.75 gives 30, then 0.75×60 = 45
                            ' gives 4500/100. The sign is dropped here, so the hemisphere is
                            ' carried only by the reference tag.
                            Dim Deg As Double = Math.Abs(CDbl(SetVal))
                            Dim ValMin As Double = Math.Abs(Deg)
                            Dim Num0 As Double = Math.Truncate(ValMin)
                            ValMin = (ValMin - Num0) * 60.0#
                            Dim Num1 As Double = Math.Truncate(ValMin)
                            ValMin = (ValMin - Num1) * 60.0#
                            Dim Num2 As Double = ValMin
                            Dim SetNew(24) As Byte
                            Array.Copy(BitConverter.GetBytes(GenConvert.CInt32(Num0)), 0, SetNew, 0, 4)
                            Array.Copy(BitConverter.GetBytes(GenConvert.CInt32(1)), 0, SetNew, 4, 4)
                            Array.Copy(BitConverter.GetBytes(GenConvert.CInt32(Num1)), 0, SetNew, 8, 4)
                            Array.Copy(BitConverter.GetBytes(GenConvert.CInt32(1)), 0, SetNew, 12, 4)
                            Array.Copy(BitConverter.GetBytes(GenConvert.CInt32(Num2 * 100)), 0, SetNew, 16, 4)
                            Array.Copy(BitConverter.GetBytes(GenConvert.CInt32(100)), 0, SetNew, 20, 4)
                            PrpItm.Value = SetNew : PrcBmp.SetPropertyItem(PrpItm)
                        Case Else   'GPSALT
                            ' Other rational tags are written as one numerator/denominator pair,
                            ' and only when the value is 8 bytes long. An item created above with
                            ' PrpLen 8 passes this check.
                            Dim ValByt As Integer = PrpItm.Value.Length : If ValByt <> 8 Then Return
                            Dim SetNew(7) As Byte
                            Dim N1, N2 As Integer
                            ' RationalEstimate fills N1 and N2 from the parsed value; for "NaN" it
                            ' is not called and both stay 0.
                            If SetVal <> "NaN" Then
                                RationalEstimate(Val(SetVal), N1, N2)
                                Array.Copy(BitConverter.GetBytes(GenConvert.CInt32(N1)), 0, SetNew, 0, 4)
                                Array.Copy(BitConverter.GetBytes(GenConvert.CInt32(N2)), 0, SetNew, 4, 4)
                            End If
                            ' A zero numerator or denominator leaves the item as it was, so a
                            ' failed estimate writes nothing.
                            If N1 <> 0 And N2 <> 0 Then PrpItm.Value = SetNew : PrcBmp.SetPropertyItem(PrpItm)
                    End Select

            End Select
        End If

    End Sub

    ''' <summary>
    ''' Writes the bitmap's properties into the saved JPEG as its EXIF block (APP1 after the start
    ''' marker) when the encoder wrote none, as Mono's writes none: IFD0 pointing to the Exif IFD
    ''' (tags from 0x8000) and the GPS IFD (tags 0 to 31). Thumbnail properties (0x5000 to 0x7FFF)
    ''' are left out.
    ''' </summary>
    Private Sub ExifWrite(ByVal ImgFil As String, ByVal PrpLst As Imaging.PropertyItem())
        ' Segments are walked from offset 2, just past the start-of-image marker. The walk stops
        ' at start-of-scan (FF DA), at a byte that is not a marker, or within 8 bytes of the end.
        Dim JpgByt As Byte() = File.ReadAllBytes(ImgFil)
        Dim SegPos As Integer = 2
        Do While SegPos + 8 < JpgByt.Length AndAlso JpgByt(SegPos) = &HFF AndAlso JpgByt(SegPos + 1) <> &HDA
            ' An APP1 segment whose payload starts with "Exif" means the encoder already wrote the
            ' block, so the file is left untouched.
            If JpgByt(SegPos + 1) = &HE1 AndAlso Text.Encoding.ASCII.GetString(JpgByt, SegPos + 4, 4) = "Exif" Then Return
            ' The big-endian segment length counts its own two bytes but not the marker: an APP0
            ' at offset 2 with length 16 puts the next marker at 20.
            SegPos += 2 + JpgByt(SegPos + 2) * 256 + JpgByt(SegPos + 3)
        Loop
        ' TagOf keeps a property's id, type and raw value; PtrTag makes a LONG (type 4) tag whose
        ' 4-byte value is an offset.
        Dim TagOf = Function(P As Imaging.PropertyItem) Tuple.Create(P.Id, P.Type, P.Value)
        Dim PtrTag = Function(TagId As Integer, TagOff As Integer) Tuple.Create(TagId, 4S, BitConverter.GetBytes(TagOff))
        Dim GpsTag = PrpLst.Where(Function(P) P.Id <= &H1F).Select(TagOf).ToList
        Dim ExfTag = PrpLst.Where(Function(P) P.Id >= &H8000 AndAlso P.Id <> &H8298 AndAlso P.Id <> &H8769 AndAlso P.Id <> &H8825).Select(TagOf).ToList
        Dim IfdTag = PrpLst.Where(Function(P) (P.Id > &H1F AndAlso P.Id < &H5000) OrElse P.Id = &H8298).Select(TagOf).ToList
        ' Pointers are 4-byte values wherever they point, so IFD0's length is known before the offsets.
        IfdTag.Add(PtrTag(&H8769, 0)) : IfdTag.Add(PtrTag(&H8825, 0))
        ' Offsets count from the start of the TIFF header, whose 8 bytes come first. The Exif IFD
        ' starts right after IFD0 and its data, and the GPS IFD right after the Exif IFD and its
        ' data.
        Dim ExfOff As Integer = 8 + ExifIfd(IfdTag, 8).Length
        Dim ExfByt As Byte() = ExifIfd(ExfTag, ExfOff)
        Dim GpsOff As Integer = ExfOff + ExfByt.Length
        ' The two placeholder pointers are the last two entries added, so they are replaced in
        ' place. Their size does not change, so the offsets computed above still hold.
        IfdTag(IfdTag.Count - 2) = PtrTag(&H8769, ExfOff) : IfdTag(IfdTag.Count - 1) = PtrTag(&H8825, GpsOff)
        ' "II" marks little-endian order, followed by the magic number 42 and IFD0 at offset 8.
        Dim TifByt As New List(Of Byte)({&H49, &H49, &H2A, 0, 8, 0, 0, 0})
        TifByt.AddRange(ExifIfd(IfdTag, 8)) : TifByt.AddRange(ExfByt) : TifByt.AddRange(ExifIfd(GpsTag, GpsOff))
        ' The APP1 length counts its own 2 length bytes and the 6 bytes "Exif\0\0" as well as the
        ' TIFF data.
        Dim AppLen As Integer = 8 + TifByt.Count
        Dim AppByt As New List(Of Byte)({&HFF, &HE1, CByte(AppLen >> 8), CByte(AppLen And &HFF), &H45, &H78, &H69, &H66, 0, 0})
        AppByt.AddRange(TifByt)
        ' The new segment goes directly after the start-of-image marker, ahead of every existing
        ' segment.
        File.WriteAllBytes(ImgFil, JpgByt.Take(2).Concat(AppByt).Concat(JpgByt.Skip(2)).ToArray)
    End Sub

    ''' <summary>
    ''' One little-endian TIFF IFD at IfdOff (tags in ascending order, no next IFD) followed by its
    ''' values longer than 4 bytes. A tag listed twice is written once, the first: Mono lists the
    ''' interoperability tags 1 and 2 beside the GPS tags of the same numbers.
    ''' </summary>
    Private Function ExifIfd(ByVal TagLst As List(Of Tuple(Of Integer, Short, Byte())), ByVal IfdOff As Integer) As Byte()
        ' Duplicate ids keep their first occurrence. Ids are then sorted, since TIFF readers
        ' expect ascending tags.
        Dim TagSrt = TagLst.GroupBy(Function(T) T.Item1).Select(Function(G) G.First).OrderBy(Function(T) T.Item1).ToList
        ' Values that don't fit in 4 bytes follow the IFD, which takes 2 bytes of entry count, 12
        ' bytes per entry and 4 bytes of next-IFD offset. With IfdOff 8 and 3 entries, the data
        ' starts at 8 + 2 + 36 + 4 = 50.
        Dim DatOff As Integer = IfdOff + 2 + 12 * TagSrt.Count + 4
        Dim IfdByt As New List(Of Byte)(BitConverter.GetBytes(CShort(TagSrt.Count)))
        Dim DatByt As New List(Of Byte)
        For Each TagCur In TagSrt
            ' Bytes per value of EXIF types 1 to 12 (byte, ASCII, short, long, rational, ...).
            Dim TypLen As Integer = {1, 1, 1, 2, 4, 8, 1, 1, 2, 4, 8, 4, 8}(TagCur.Item2)
            IfdByt.AddRange(BitConverter.GetBytes(CUShort(TagCur.Item1)))
            IfdByt.AddRange(BitConverter.GetBytes(TagCur.Item2))
            ' The count is in values, not bytes: an 8-byte rational gives 1, and a 7-byte ASCII
            ' string gives 7.
            IfdByt.AddRange(BitConverter.GetBytes(TagCur.Item3.Length \ TypLen))
            ' Values of up to 4 bytes sit in the entry itself, left-aligned and zero-padded to 4.
            If TagCur.Item3.Length <= 4 Then
                IfdByt.AddRange(TagCur.Item3) : IfdByt.AddRange(New Byte(3 - TagCur.Item3.Length) {})
            Else
                ' Longer values get an offset into the data area. Each is padded to an even
                ' length, so the next value starts on a word boundary.
                IfdByt.AddRange(BitConverter.GetBytes(DatOff + DatByt.Count))
                DatByt.AddRange(TagCur.Item3) : If DatByt.Count Mod 2 = 1 Then DatByt.Add(0)
            End If
        Next
        ' A zero next-IFD offset ends the chain. The returned array is the IFD followed by its
        ' data, and callers use its length to place the next IFD.
        IfdByt.AddRange(BitConverter.GetBytes(0))
        IfdByt.AddRange(DatByt)
        Return IfdByt.ToArray
    End Function

    ''' <summary>
    ''' Returns the six world-file values A, D, B, E, C, F in file order, or an empty list when none
    ''' are found; callers accept only a count of 6.
    ''' </summary>
    Private Function ReadWorldParms(ImgFil As String) As List(Of Double)
        Dim LocLst As New List(Of Double)
        Dim Extens As String = Path.GetExtension(ImgFil)
        Dim FilNam As String = ImgFil.Replace(Extens, "")
        ' The world file name keeps the dot, the first and the third letter of the extension, then
        ' adds "w": ".jpg" gives ".jgw" and ".tif" gives ".tfw". An extension shorter than four
        ' characters makes Substring throw.
        Dim PwlExt As String = Extens.Substring(0, 2) & Extens.Substring(3, 1)
        Dim PwlFil As String = ImgFil.Replace(Extens, "") & PwlExt.ToLower & "w"
        If File.Exists(PwlFil) Then
            Dim PwlCon As New List(Of String)
            Dim PwlTxt As String = File.ReadAllText(PwlFil)
            ' Text with CR LF is split on CR, so every line after the first keeps a leading LF.
            ' Text with neither separator yields no lines and an empty result.
            If PwlTxt.Contains(vbCrLf) Then
                PwlCon.AddRange(PwlTxt.Split(vbCr))
            ElseIf PwlTxt.Contains(vbLf) Then
                PwlCon.AddRange(PwlTxt.Split(vbLf))
            End If
            ' Only the first six lines are read, and a file with fewer gives an empty list.
            If PwlCon.Count >= 6 Then
                For NdxCur As Integer = 0 To 5
                    LocLst.Add(GenStrings.ToDouble(PwlCon(NdxCur)))
                Next
            End If
        Else
            ' Without a world file, the GeoTIFF tags in the image are used: 0x8482 is the model
            ' tiepoint and 0x830E the model pixel scale. An image with no tiepoint gives an empty
            ' list.
            Using StrFle As New FileStream(ImgFil, FileMode.Open)
                Using BmpImg As Bitmap = Bitmap.FromStream(StrFle)
                    For Each PrpItm In BmpImg.PropertyItems
                        If PrpItm.Id = &H8482 Then
                            ' Tiepoint values are raster I, J, K followed by model X, Y, Z, so
                            ' indexes 3 and 4 are the model position of the tied pixel. With a
                            ' tiepoint but no pixel scale tag, GetPropertyItem throws.
                            Dim PrpLst As List(Of Double) = ToDoubleList(BmpImg.GetPropertyItem(&H8482))
                            Dim Xres As Double = 0.0 + GenImage.ToDouble(BmpImg.GetPropertyItem(&H830E), 0)
                            ' The pixel scale holds doubles, X at byte 0 and Y at byte 8. Y is
                            ' negated because image rows run downward while world Y runs up.
                            Dim Yres As Double = 0.0 - GenImage.ToDouble(BmpImg.GetPropertyItem(&H830E), 8)
                            Dim CamX As Double = PrpLst(3)
                            Dim CamY As Double = PrpLst(4)
                            LocLst.Add(Xres)            'X Axis Scale Value
                            LocLst.Add(0)               'X Axis Rotation
                            LocLst.Add(0)               'Y Axis Rotation
                            LocLst.Add(Yres)            'Y Axis Scale Value
                            ' The tiepoint is moved by half a pixel scale on each axis. X 1000
                            ' with scale 0.5 gives 1000.25, and Y 2000 with scale -0.5 gives
                            ' 1999.75.
                            LocLst.Add(CamX + Xres.MultiplyBy(0.5))            'X Origin
                            LocLst.Add(CamY + Yres.MultiplyBy(0.5))            'Y Origin
                            Exit For
                        End If
                    Next : StrFle.Close()
                End Using
            End Using
        End If
        Return LocLst
    End Function

    ''' <summary>
    ''' Places each selected photo at its geotag position as an anonymous block holding the raster
    ''' image, shown as the content of a multileader. The scale factor sets the block scale, the
    ''' landing gap and the leader length.
    ''' </summary>
    Public Sub GeoInsert()
        SetCommandHelp(ActEdt, "")
        Dim CmdNam As String = "ImgGeoIns"
        Dim ObjFld As New OpenFileDialog
        ObjFld.Filter = "All Supported Formats|*.jpg;*.tif|" _
                            & "Joint Photographic Experts Group (*.jpg)|*.jpg|" _
                            & "Tagged Image File (*.tif)|*.tif"
        ObjFld.Title = "Select Images"
        ObjFld.Multiselect = True

        If ObjFld.ShowDialog() = DialogResult.OK Then
            Dim ObjJpt As New PromptDoubleOptions(vbCrLf + "DS> Scale Factor ")
            ' The default is the last scale entered, kept in the registry under this command's
            ' name.
            ObjJpt.DefaultValue = CDbl(RegGetValue("C3DTools", CmdNam, "SclOpt", 1.0#))
            Dim ObjJpr As PromptDoubleResult = ActEdt.GetDouble(ObjJpt)
            If ObjJpr.Status <> PromptStatus.OK Then Return
            RegPutValue("C3DTools", CmdNam, "SclOpt", ObjJpr.Value)

            Using ObjTrx As Transaction = ActDbs.TransactionManager.StartTransaction()
                Dim objBtt As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForWrite)
                Dim ObjBtr As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                Dim SesGid As String = Project.DwgCodeGet()
                ProgressInit(ActEdt, "Processing: ", ObjFld.FileNames.Length)

                For Each ImgFil As String In ObjFld.FileNames
                    Dim GeoNfo As ImageInfo = GetGeoInfo(ImgFil)
                    Dim LatLng As New Point3d(GeoNfo.LngVal, GeoNfo.LatVal, GeoNfo.AltVal)
                    ' Only a point equal to the origin in all three coordinates is treated as
                    ' untagged and skipped with a message. A photo with zero latitude and
                    ' longitude but a nonzero altitude is still placed.
                    If Not LatLng.Equals(Point3d.Origin) Then
                        Dim InsPnt As Point3d = Project.FromLatLon(LatLng, -1)
                        ' Each photo gets its own anonymous block ("*U") so that the image can be
                        ' carried as multileader block content.
                        Dim BlkRef As BlockTableRecord = New BlockTableRecord()
                        BlkRef.Name = "*U"
                        objBtt.Add(BlkRef)
                        ObjTrx.AddNewlyCreatedDBObject(BlkRef, True)

                        Dim ImgDef As RasterImageDef = ImageLoad(ActDbs, ImgFil)
                        Dim ImgIns As RasterImage = AddImage(BlkRef, ImgDef, Nothing, 1.0#)
                        Dim ImgAng As Double = GenDouble.ToDegrees(ImgDef.Size.Angle)

                        ' EXIF orientation values 6, 3 and 8 mean the camera was turned, so the
                        ' image is rotated by 270, 180 or 90 degrees. Any other value leaves it
                        ' unrotated.
                        If GeoNfo.CamOri > 1 Then
                            Select Case GeoNfo.CamOri
                                Case 6 : ImgIns.Rotation = Deg2Rad(270)
                                Case 3 : ImgIns.Rotation = Deg2Rad(180)
                                Case 8 : ImgIns.Rotation = Deg2Rad(90)
                            End Select
                        End If

                        Dim PntLdr As Point3d = InsPnt
                        ' The landing point comes from PntPolar at 135 from the photo position, at
                        ' a distance of twice the scale factor, so the leader grows with the block
                        ' scale.
                        Dim PntLnd As Point3d = PntPolar(PntLdr, 135, ObjJpr.Value.MultiplyBy(2), Double.MinValue)
                        Dim MltRef As New MLeader()
                        MltRef.SetDatabaseDefaults()
                        Dim LdrNdx As Integer = MltRef.AddLeader()
                        Dim LinNdx As Integer = MltRef.AddLeaderLine(LdrNdx)
                        MltRef.SetDogleg(LdrNdx, Vector3d.XAxis)
                        MltRef.SetTextAttachmentType(TextAttachmentType.AttachmentMiddle, LeaderDirectionType.LeftLeader)
                        MltRef.AddFirstVertex(LinNdx, PntLdr)
                        MltRef.AddLastVertex(LinNdx, PntLnd)
                        MltRef.ContentType = ContentType.BlockContent
                        MltRef.BlockContentId = BlkRef.ObjectId
                        MltRef.BlockScale = New Scale3d(ObjJpr.Value)
                        MltRef.LandingGap = ObjJpr.Value
                        ObjBtr.AppendEntity(MltRef)
                        ObjTrx.AddNewlyCreatedDBObject(MltRef, True)

                    Else
                        EchoString(ActEdt, "DS> [" + Path.GetFileNameWithoutExtension(ImgFil) + "] Ignored, Zero Lat/Long !!!", True)
                    End If
                    ProgressBump(ActEdt)
                Next
                ProgressStop(ActEdt)
                ' There is one commit for all photos. An exception before it leaves the
                ' transaction uncommitted, and none of the new blocks are kept.
                ObjTrx.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Writes the position and heading of selected block references into the GPS tags of the JPEG
    ''' each one links to by hyperlink.
    ''' </summary>
    Public Sub GpsUpdate()
        SetCommandHelp(ActEdt, "")
        ActEdt.WriteMessage(vbLf & "DS> Select GpsCamera Blocks ...")
        Dim TypVal(0) As TypedValue : TypVal.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
        Dim SelFlt As New SelectionFilter(TypVal)
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFlt)
        If SelRes.Status <> PromptStatus.OK Then Return
        Dim ImgCnt As Integer = 0

        Using ObjTrx As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim SesGid As String = Project.DwgCodeGet()

            For Each ObjId As ObjectId In SelRes.Value.GetObjectIds
                Dim ObjEnt As Entity = ObjTrx.GetObject(ObjId, OpenMode.ForRead)

                If TypeOf (ObjEnt) Is BlockReference Then
                    Dim BlgRef As BlockReference = CType(ObjEnt, BlockReference)

                    If BlgRef.Hyperlinks.Count > 0 Then
                        Dim ImgFpt As String = ""
                        ' When several hyperlinks end in .JPG, the last one in the loop wins.
                        For Each ObjHyp As HyperLink In BlgRef.Hyperlinks
                            If ObjHyp.Name.ToUpper.EndsWith(".JPG") Then
                                If ObjHyp.SubLocation = "" Then
                                    If IsRelativeName(ObjHyp.Name) = False Then
                                        ImgFpt = ObjHyp.Name
                                    Else
                                        ' Relative names are resolved against the drawing's full
                                        ' path. A non-empty SubLocation is prepended as it stands.
                                        ImgFpt = GetRelativeRev(DwgFull(ActEdt), ObjHyp.Name)
                                    End If
                                Else
                                    ImgFpt = ObjHyp.SubLocation & ObjHyp.Name
                                End If
                            End If
                        Next

                        ' A path that doesn't exist is looked up by its bare file name through
                        ' FindInPath, and replaced only when a valid path comes back.
                        If File.Exists(ImgFpt) = False Then
                            Dim AbsFpt As String = FindInPath(ActEdt, Path.GetFileName(ImgFpt), True)
                            If GenStrings.IsValid(AbsFpt) Then ImgFpt = AbsFpt
                        End If
                        If File.Exists(ImgFpt) Then
                            Dim InsPnt As Point3d = BlgRef.Position
                            ' The result holds longitude in X, latitude in Y and altitude in Z,
                            ' the same order GeoInsert builds.
                            Dim LatLng As Point3d = Project.ToLatLon(InsPnt, False)
                            Dim HdgDeg As Double = Math2Azimuth(BlgRef.Rotation)

                            ' The bitmap is loaded from a temporary copy, because a Bitmap built
                            ' from a file keeps that file open, which would block the Save to the
                            ' original below.
                            Dim BmpTmp As String = System.IO.Path.GetTempPath() + "tempfile.jpg"
                            File.Copy(ImgFpt, BmpTmp, True)
                            Dim BmpJpg As New Bitmap(BmpTmp)
                            ' The lengths passed match PropItemPost's encodings: 4 version digits,
                            ' 7 bytes for "WGS-84" with its null, 24 bytes for three rationals,
                            ' and 8 for one.
                            PropItemPost(BmpJpg, 0, 1, 4, "2200", True)                       '"GPS Tag Version"
                            PropItemPost(BmpJpg, 18, 2, 7, "WGS-84", True)                    '"GPS Reference Datum"
                            PropItemPost(BmpJpg, 2, 5, 24, LatLng.Y.ToString, True)           '"GPS Storage Latitude"
                            ' A value of exactly zero gets S or W. The magnitude is written without sign, so this only
                            ' changes the reference letter.
                            PropItemPost(BmpJpg, 1, 2, 2, IIf(LatLng.Y > 0, "N", "S"), True)  '"GPS Storage Latitude Reference"
                            PropItemPost(BmpJpg, 4, 5, 24, LatLng.X.ToString, True)           '"GPS Storage Longitude"
                            PropItemPost(BmpJpg, 3, 2, 2, IIf(LatLng.X > 0, "E", "W"), True)  '"GPS Storage Longitude Reference"
                            ' The altitude is written as its magnitude, and its reference (1 below sea level) only
                            ' with it: an altitude of 0 is not written, and the photo keeps both as they were.
                            PropItemPost(BmpJpg, 6, 5, 8, Math.Abs(LatLng.Z).ToString, True)  '"GPS Altitude"
                            If Math.Abs(LatLng.Z) > 0 Then PropItemPost(BmpJpg, 5, 1, 1, IIf(LatLng.Z >= 0, "0", "1"), True)  '"GPS Altitude Reference"
                            PropItemPost(BmpJpg, 17, 5, 8, HdgDeg.ToString, True)             '"GPS Img Direction"
                            PropItemPost(BmpJpg, 24, 5, 8, HdgDeg.ToString, False)            '"GPS Destination Bearing"
                            ' The original is backed up before being overwritten. Save writes the
                            ' edited properties, and ExifWrite then adds an EXIF segment only if
                            ' Save produced none.
                            BackupFile(ImgFpt, True)
                            BmpJpg.Save(ImgFpt)
                            ExifWrite(ImgFpt, BmpJpg.PropertyItems)
                            BmpJpg.Dispose()
                            File.Delete(BmpTmp)
                            ' Only images actually rewritten are counted; blocks with no link or
                            ' no file are not.
                            ImgCnt += 1
                        Else
                            EchoString(ActEdt, "DS> (" + ImgFpt + ") No File Found", True)
                        End If
                    End If
                End If
            Next : ObjTrx.Commit()
        End Using

        EchoString(ActEdt, "DS> Total of (" + ImgCnt.ToString + ") Images Updated.", True)

    End Sub

    ''' <summary>
    ''' Replaces each selected image with a resampled copy at a chosen percentage of its pixel size,
    ''' saved beside the source with the percentage in its name. The entity is then rescaled.
    ''' </summary>
    Public Sub Resolution()
        SetCommandHelp(ActEdt, "")
        Dim CmdNam As String = "ImgChgRes"
        If RasterImageDef.GetImageDictionary(ActDbs).IsValid Then
            Dim TypVal(0) As TypedValue : TypVal(0) = New TypedValue(DxfCode.Start, "IMAGE")
            Dim SelFlt As New SelectionFilter(TypVal)
            Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFlt)
            If SelRes.Status <> PromptStatus.OK Then Return

            Dim ObjJpt As New PromptIntegerOptions(vbCrLf + "DS> Percentage of Existing Resolution:")
            ' The percentage is limited to 1 to 99, so the copy is always smaller than the source.
            ObjJpt.AllowZero = False : ObjJpt.AllowNegative = False : ObjJpt.UpperLimit = 99
            ObjJpt.DefaultValue = CInt(RegGetValue("C3DTools", CmdNam, "KepPer", 50))
            Dim ObjJpr As PromptIntegerResult = ActEdt.GetInteger(ObjJpt)
            If ObjJpr.Status <> PromptStatus.OK Then Return
            Dim Counter As Integer = 0 : RegPutValue("C3DTools", CmdNam, "KepPer", ObjJpr.Value)

            Using ObjTrx As Transaction = ActDbs.TransactionManager.StartTransaction()
                For Each ImgIds As ObjectId In SelRes.Value.GetObjectIds
                    Dim ImgIns As RasterImage = ImgIds.GetObject(OpenMode.ForWrite)
                    Dim ImgDef As RasterImageDef = ImgIns.ImageDefId.GetObject(OpenMode.ForWrite, True)
                    Dim ImgWrk As RasterImageDef = ImgDef
                    Dim ImgErs As Boolean = False

                    ' Only definitions used by a single image are changed, since repointing a
                    ' shared definition would change the other images too.
                    If ImgWrk.GetEntityCount(ImgErs) = 1 Then
                        Dim ImgTyp As String = ImgDef.FileType
                        Select Case ImgTyp
                            Case "BMP", "JPG", "TIF", "PNG"
                                Dim ScfAdb As Double = ObjJpr.Value / 100 : Dim ImgFdr As String = Path.GetDirectoryName(ImgDef.SourceFileName)
                                Dim ImgNam As String = Path.GetFileNameWithoutExtension(ImgDef.SourceFileName)
                                Dim ImgExt As String = Path.GetExtension(ImgDef.SourceFileName)
                                Dim ImgFil As String = ImgFdr & "\" & ImgNam & " (" & CStr(ObjJpr.Value) & "%)" & ImgExt
                                Dim ImgOrg As Point3d

                                Using ImgObj As Bitmap = LoadByStream(ImgDef.SourceFileName)
                                    ' CInt rounds a half to the nearest even number: a 333-pixel
                                    ' width at 50% gives 166.5, which becomes 166.
                                    Dim Xpix As Integer = CInt(ImgObj.Width * ScfAdb)
                                    Dim Ypix As Integer = CInt(ImgObj.Height * ScfAdb)

                                    Using ImgScl As Bitmap = New Bitmap(Xpix, Ypix)
                                        Using ImgGfx As Graphics = Graphics.FromImage(ImgScl)
                                            ImgGfx.DrawImage(ImgObj, 0, 0, ImgScl.Width, ImgScl.Height)
                                        End Using : SaveAs(ImgScl, ImgFil, 100)
                                    End Using

                                    ' The factor becomes old width over new width, which inverts
                                    ' the actual pixel reduction: 333 / 166 ≈ 2.006, not exactly
                                    ' 2.
                                    ScfAdb = GenInteger.ToDouble(ImgObj.Width) / GenInteger.ToDouble(Xpix)
                                End Using

                                ' The definition is repointed to the new file and reloaded before
                                ' scaling. The scaling is about the image's first corner, so that
                                ' corner stays where it was.
                                ImgDef.SourceFileName = ImgFil : ImgDef.Load()
                                ImgOrg = Corners(ImgIns)(0)
                                ImgIns.TransformBy(Matrix3d.Scaling(ScfAdb, ImgOrg))
                        End Select
                    End If
                    ' The counter also includes images skipped for a shared definition or an
                    ' unlisted file type.
                    Counter += 1
                Next : ObjTrx.Commit()
            End Using

            EchoString(ActEdt, "DS> Total of (" + Counter.ToString + ") image files processed.", True)
        Else
            EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Offers four world-file tasks chosen by keyword, and remembers the choice in the registry as
    ''' the next default.
    ''' </summary>
    Public Sub WorldCommand()
        SetCommandHelp(ActEdt, "")
        Dim CmdNam As String = "ImgWldCmd"
        Dim OptJpr As New PromptKeywordOptions(vbLf & "DS> Option ")
        OptJpr.Keywords.Add("Drawings") : OptJpr.Keywords.Add("Insert")
        OptJpr.Keywords.Add("Make") : OptJpr.Keywords.Add("Tiles")
        OptJpr.Keywords.Default = CStr(RegGetValue("C3DTools", CmdNam, "PriOpt", "Insert"))
        Dim ObjJpr As PromptResult = ActEdt.GetKeywords(OptJpr)
        If ObjJpr.Status <> PromptStatus.OK And ObjJpr.Status <> PromptStatus.Keyword Then Return
        RegPutValue("C3DTools", CmdNam, "PriOpt", ObjJpr.StringResult)

        Select Case ObjJpr.StringResult
            Case "Drawings"
                'Create drawings with extents from world files ( One image per drawing )
                Dim ObjFld As New OpenFileDialog
                ObjFld.Filter = ExtFilters(ImageFormats(ActEdt))
                ObjFld.Title = "Select Image Files"
                ObjFld.Multiselect = True

                If ObjFld.ShowDialog() = DialogResult.OK Then
                    Dim DwgCnt As Integer = 0

                    For Each ImgFil As String In ObjFld.FileNames
                        Dim WldLst As List(Of Double) = ReadWorldParms(ImgFil)

                        ' Images without six world values are skipped silently here, unlike in
                        ' Insert and Tiles.
                        If WldLst.Count = 6 Then
                            Dim DwgFil As String = ImgFil.Replace(Path.GetExtension(ImgFil), ".dwg")

                            ' Each image gets its own new database with default contents and no
                            ' document. It is saved next to the image under the same name with
                            ' .dwg, after its transaction commits and the view is zoomed to
                            ' extents.
                            Using ObjDwg As New Database(True, False)

                                Using ObjTrx As Transaction = ObjDwg.TransactionManager.StartTransaction()
                                    Dim BlkRec As BlockTableRecord = ModelSpace(ObjDwg, OpenMode.ForWrite)
                                    Dim ImgDef As RasterImageDef = ImageLoad(ObjDwg, ImgFil)
                                    Dim ImgIns As RasterImage = AddImage(BlkRec, ImgDef, WldLst)
                                    ObjTrx.Commit()
                                End Using

                                SupExtDatabase.ZoomExtents(ObjDwg)
                                ObjDwg.SaveAs(DwgFil, DwgVersion.Current)
                            End Using

                            DwgCnt += 1
                        End If
                    Next

                    EchoString(ActEdt, "DS> Total of (" + DwgCnt.ToString + ") drawings created from world files.", True)
                End If

            Case "Insert"
                Dim ObjFld As New OpenFileDialog
                ObjFld.Filter = ExtFilters(ImageFormats(ActEdt))
                ObjFld.Title = "Select Image Files"
                ObjFld.Multiselect = True

                If ObjFld.ShowDialog() = DialogResult.OK Then
                    Dim ImgCnt As Integer = 0
                    Dim ObjDbs As Database = MsgBox.DocumentManager.MdiActiveDocument.Database
                    Using ObjTrx As Transaction = ObjDbs.TransactionManager.StartTransaction()
                        Dim BlkRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                        For Each ImgFil As String In ObjFld.FileNames
                            Dim WldLst As List(Of Double) = ReadWorldParms(ImgFil)

                            If WldLst.Count = 6 Then
                                Dim ImgDef As RasterImageDef = ImageLoad(ActDbs, ImgFil)
                                Dim ImgIns As RasterImage = AddImage(BlkRec, ImgDef, WldLst)
                                ' Each image is moved to the bottom of the draw order, below the
                                ' existing model-space entities.
                                MoveToBottom(BlkRec, ImgIns.ObjectId)
                                ImgCnt += 1
                            Else
                                EchoString(ActEdt, "DS> [" + Path.GetFileNameWithoutExtension(ImgFil) + "] Unable to determine world extents !!!", True)
                            End If
                        Next

                        ObjTrx.Commit()
                    End Using

                    EchoString(ActEdt, "DS> Total of (" + ImgCnt.ToString + ") images inserted, zoom extents may be necessary.", True)
                End If

            Case "Make"
                'Create world file of existing images in the drawing.
                Dim ObjDbs As Database = MsgBox.DocumentManager.MdiActiveDocument.Database
                If RasterImageDef.GetImageDictionary(ObjDbs).IsValid Then
                    Dim ObjMsg As String = "DS> Important: World files automatically written to the image folder ..."
                    ActEdt.WriteMessage(vbCrLf + ObjMsg + vbCr)

                    Dim TypVal(0) As TypedValue : TypVal(0) = New TypedValue(DxfCode.Start, "IMAGE")
                    Dim SelFlt As New SelectionFilter(TypVal)
                    Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFlt)
                    If SelRes.Status <> PromptStatus.OK Then Return
                    Dim ImgCnt As Integer = 0

                    ' This transaction only reads and is never committed, so disposing it aborts
                    ' it and leaves the drawing unchanged.
                    Using ObjTrx As Transaction = ObjDbs.TransactionManager.StartTransaction()

                        For Each ObjId As ObjectId In SelRes.Value.GetObjectIds()
                            Dim ImgNam As String = ""
                            Dim ImgRef As RasterImage = CType(ObjTrx.GetObject(ObjId, OpenMode.ForRead), RasterImage)
                            ' The definition is opened even when it is erased (third argument
                            ' True).
                            Dim ImgDef As RasterImageDef = CType(ObjTrx.GetObject(ImgRef.ImageDefId, OpenMode.ForRead, True), RasterImageDef)
                            Dim ImgFpt As String = ImgDef.SourceFileName
                            Dim ImgEXT As String = Path.GetExtension(ImgFpt)
                            Dim ImgFIL As String = ImgFpt.Replace(ImgEXT, "")
                            Dim FilExt As String = ImgEXT.Substring(0, 2) & ImgEXT.Substring(3, 1)
                            ' The extension rule is the same one ReadWorldParms uses, so a file
                            ' written here is the one that would be read back.
                            Dim PwlFpt As String = ImgFpt.Replace(ImgEXT, "") & FilExt.ToLower & "w"
                            BackupFile(PwlFpt, False)
                            ' The pixel-to-model transform's X and Y axis vectors give the
                            ' per-pixel terms A, D and B, E, and its origin gives C and F. They
                            ' are written in world-file order with 16 decimal places.
                            Dim MtxTrn As CoordinateSystem3d = ImgRef.PixelToModelTransform.CoordinateSystem3d

                            Using PwlFil As New IO.StreamWriter(PwlFpt, False, System.Text.Encoding.Default)
                                PwlFil.WriteLine(MtxTrn.Xaxis.X.ToString("f16"))    'Scale X Component
                                PwlFil.WriteLine(MtxTrn.Xaxis.Y.ToString("f16"))
                                PwlFil.WriteLine(MtxTrn.Yaxis.X.ToString("f16"))
                                PwlFil.WriteLine(MtxTrn.Yaxis.Y.ToString("f16"))    'Scale Y Component
                                PwlFil.WriteLine(MtxTrn.Origin.X.ToString("f16"))    'World X Coordinate
                                PwlFil.WriteLine(MtxTrn.Origin.Y.ToString("f16"))    'World Y Coordinate
                                PwlFil.Close()
                            End Using

                            ImgCnt += 1

                        Next

                    End Using

                    EchoString(ActEdt, "DS> Total of (" + ImgCnt.ToString + ") world files created.", True)
                Else
                    EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
                End If

            Case "Tiles"
                Dim ObjFld As New OpenFileDialog
                ObjFld.Filter = ExtFilters(ImageFormats(ActEdt))
                ObjFld.Title = "Select Image Files"
                ObjFld.Multiselect = True

                If ObjFld.ShowDialog() = DialogResult.OK Then

                    Dim ImgCnt As Integer = 0

                    Dim ObjDbs As Database = MsgBox.DocumentManager.MdiActiveDocument.Database
                    Using ObjTrx As Transaction = ObjDbs.TransactionManager.StartTransaction()
                        Dim BlkRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                        ProgressInit(ActEdt, "Drawing:", ObjFld.FileNames.Length)

                        For Each ImgFil As String In ObjFld.FileNames
                            Dim WldLst As List(Of Double) = ReadWorldParms(ImgFil)

                            If WldLst.Count = 6 Then
                                Dim RefPts As New List(Of Point3d)
                                ' With zero rotation terms, the footprint comes from the pixel
                                ' size and world values alone, without loading the image into the
                                ' drawing.
                                If WldLst(1).Equals(0.0#) AndAlso WldLst(2).Equals(0.0#) Then
                                    'No Rotation Defined
                                    Dim ImgXdm As Int32, ImgYdm As Int32

                                    Using fs As IO.Stream = IO.File.OpenRead(ImgFil)
                                        ' FromStream with validation off reads the size without
                                        ' checking all of the image data.
                                        Using img As Drawing.Image = Drawing.Image.FromStream(fs, False, False)
                                            ImgXdm = img.Width
                                            ImgYdm = img.Height
                                        End Using
                                    End Using
                                    Dim WldNor As Double = 0.0#, WldUpr As Double = 0.0#, WldELc As Double = 0.0#, WldWst As Double = 0.0#
                                    ' The edges lie half a pixel beyond the outer pixel centres.
                                    ' With C 1000, A 0.5 and width 200, the x edges are 999.75 and
                                    ' 1099.75. With F 2000, E -0.5 and height 100, the top is
                                    ' 2000.25 and the bottom 1950.25.
                                    WldNor = WldLst(5) + Math.Abs(WldLst(3)) * 0.5
                                    WldUpr = WldLst(5) - (ImgYdm * Math.Abs(WldLst(3))) + Math.Abs(WldLst(3)) * 0.5
                                    WldELc = WldLst(4) - Math.Abs(WldLst(0)) * 0.5
                                    WldWst = WldLst(4) + (ImgXdm * Math.Abs(WldLst(0))) - Math.Abs(WldLst(0)) * 0.5
                                    ' The corners run lower-left, upper-left, upper-right,
                                    ' lower-right.
                                    RefPts.Add(New Point3d(WldELc, WldUpr, 0.0))
                                    RefPts.Add(New Point3d(WldELc, WldNor, 0.0))
                                    RefPts.Add(New Point3d(WldWst, WldNor, 0.0))
                                    RefPts.Add(New Point3d(WldWst, WldUpr, 0.0))
                                Else
                                    'Create base raster image
                                    Dim ImgDef As RasterImageDef = ImageLoad(ActDbs, ImgFil)
                                    ' With rotation, the image is inserted only to read its
                                    ' corners, then it and its definition are erased again.
                                    Dim ImgIns As RasterImage = AddImage(BlkRec, ImgDef, WldLst)
                                    RefPts = Corners(ImgIns)
                                    ImgIns.Erase() : ImgDef.Erase()
                                End If

                                ' Draws a closed outline in color 1, labelled at its centroid with
                                ' the file name.
                                Dim PlyObj As Polyline = AddLwPolyline(BlkRec, RefPts, Nothing)
                                PlyObj.Closed = True : PlyObj.ColorIndex = 1
                                Dim ImgNam As String = System.IO.Path.GetFileNameWithoutExtension(ImgFil)
                                AddMtext(BlkRec, SupExtPoint3d.Centroid(RefPts, SupExtPoint3d.CentroidMethod.Standard), 0.0#, AttachmentPoint.MiddleCenter, ImgNam)
                                ImgCnt += 1
                            Else
                                EchoString(ActEdt, "DS> [" + Path.GetFileNameWithoutExtension(ImgFil) + "] Unable to determine world extents !!!", True)
                            End If
                            ProgressBump(ActEdt)
                        Next

                        ProgressStop(ActEdt)
                        ' A single commit after the loop keeps all outlines and labels; an
                        ' exception before it keeps none.
                        ObjTrx.Commit()
                    End Using

                    EchoString(ActEdt, "DS> Total of (" + ImgCnt.ToString + ") image tiles drawn, zoom extents may be necessary.", True)

                End If
        End Select

    End Sub

End Module
