' Registers the add-in's AutoCAD commands and one AutoLISP function as shared methods of a single
' class. Most commands first call SysLicValidate and then open a modal dialog, show a PaletteSet
' that is built once and reused, or hand off to a module helper; several also require
' SystemAssigned before doing anything. UpdSelLnk finds every entity carrying "DSCT_UPDATE"
' extended data and passes the ids to the list overload of ObjectUpdate. That overload runs the
' whole batch in one locked-document transaction and sends each entity to the single-id overload,
' which picks its work from a code in the xdata. The per-entity work records follow-up tasks in
' the shared DelLst, SurLst and SwpDic; the batch then swaps ids, rebuilds surfaces and erases
' leftovers before it commits.
Imports System.IO
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp
Imports Entity = Autodesk.AutoCAD.DatabaseServices.Entity
Imports Surface = Autodesk.Civil.DatabaseServices.Surface

Public Class AppCommand

    ''' <summary>
    ''' Ids to erase at the end of a batch: surplus offset curves from the "FLO" case and, after the
    ''' swap loop, the ids that end up holding the replaced geometry. The batch overload clears it
    ''' before it processes any entity.
    ''' </summary>
    Private Shared DelLst As New List(Of ObjectId)
    ''' <summary>
    ''' Surface ids collected from feature lines in the "FLO" case through CheckAdd. The batch
    ''' rebuilds the TIN surfaces in it after the per-entity pass and the id swaps, then clears it.
    ''' Unlike the other two collections, it is cleared after use, not before the batch starts.
    ''' </summary>
    Private Shared SurLst As New List(Of ObjectId)
    ''' <summary>
    ''' Maps the id of an existing linked curve to the id of a freshly built offset curve that
    ''' should replace it. Keys are unique per batch, because the "FLO" case sends a second new
    ''' curve for the same key to DelLst instead. The batch swaps each pair's ids once all entities
    ''' have been processed.
    ''' </summary>
    Private Shared SwpDic As New Dictionary(Of ObjectId, ObjectId)

    ''' <summary>
    ''' Palette sets kept for the whole session. Each is created on the first run of its command,
    ''' and later runs only set Visible again.
    ''' </summary>
    Private Shared FltEdt As PaletteSet = Nothing
    Private Shared LnkIns As PaletteSet = Nothing
    Private Shared ThuRev As PaletteSet = Nothing

#Region "Palette Dialogs"

    ''' <summary>
    ''' Same build-once pattern as the private palette sets above, but these fields are public and
    ''' can be reached from outside this class.
    ''' </summary>
    Public Shared CurTrk As PaletteSet = Nothing
    Public Shared GpsTrk As PaletteSet = Nothing
    Public Shared SelVue As PaletteSet = Nothing
    Public Shared CurLidEdt As PaletteSet = Nothing
    ''' <summary>
    ''' Further palette sets, private to this class and built lazily by GenDmsDec and GenSymMan.
    ''' </summary>
    Private Shared DmsDec As PaletteSet = Nothing
    Private Shared LibSym As PaletteSet = Nothing
#End Region

#Region "Pick Tests"
    ''' <summary>
    ''' Diagnostic command that needs no license check. It prompts for one entity and echoes its
    ''' runtime class name and DXF name, each wrapped in Chr(34) double quotes and separated by a
    ''' comma. For example, picking a line prints "AcDbLine","LINE". If the prompt is cancelled or
    ''' fails, nothing is printed.
    ''' </summary>
    <CommandMethod("PickTest")>
    Public Shared Sub PickTest()
        Dim Pnoe = ActEdt.GetEntity("PickIt: ")
        If Pnoe.Status = PromptStatus.OK Then EchoString(ActEdt, Chr(34) & Pnoe.ObjectId.ObjectClass.Name & Chr(34) & "," & Chr(34) & Pnoe.ObjectId.ObjectClass.DxfName & Chr(34), True)
    End Sub

    <CommandMethod("TestGM")>
    Public Shared Sub TestGM()
    End Sub
#End Region

#Region "Global Module"

    ''' <summary>
    ''' Refreshes every tagged object in the drawing in one batch. The object count is echoed before
    ''' and after the update, and a message is printed when nothing matches.
    ''' </summary>
    <CommandMethod("UpdSelLnk")>
    Public Shared Sub UpdSelLnk()
        Dim SerTvc As New List(Of TypedValue)
        ' The filter tests only for extended data registered under the application name
        ' "DSCT_UPDATE". Any entity with such data matches, whatever update code it holds.
        SerTvc.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))

        Dim SerFlt As New SelectionFilter(SerTvc.ToArray)
        ' SelectAll searches the whole drawing without user picking. Value is Nothing when no
        ' entity matches, and that is the test that picks the "no objects" branch below.
        Dim SerRes = ActEdt.SelectAll(New SelectionFilter(SerTvc.ToArray))
        If SerRes.Value IsNot Nothing Then
            Dim SurOid As New List(Of ObjectId)(SerRes.Value.GetObjectIds)
            EchoString(ActEdt, "DS> Updating (" & CType(SurOid.Count, String) & ") Objects ... ", False)
            GenSystem.DoEvents()
            ' The whole id set goes to the batch overload, which owns the transaction, the
            ' document lock and the cleanup.
            ObjectUpdate(SurOid)
            EchoString(ActEdt, "DS> Updating (" & CType(SurOid.Count, String) & ") Objects ... Done.", True)
            GenSystem.DoEvents()
        Else
            EchoString(ActEdt, "DS> No Updateable Objects Found !!!", True)
            GenSystem.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Batch driver for the single-id overload. It resets the shared collections, locks the
    ''' document and opens the one transaction that the single-id overload reaches through
    ''' TopTransaction. After the per-entity pass it swaps ids, rebuilds TIN surfaces and erases
    ''' DelLst in that order. Everything commits together, then the view is regenerated. Other code
    ''' must open such a transaction before it calls the single-id overload directly.
    ''' </summary>
    Public Shared Sub ObjectUpdate(ByVal OidCol As List(Of ObjectId))
        ' AppUpdAct stays True from here until the end of this method, and AppUpdLst is cleared
        ' just before the flag is reset.
        AppUpdAct = True
        DelLst.Clear() : SwpDic.Clear()
        ' The lock lets the batch write to the database even when the caller runs in application
        ' context, such as a session command or a palette.
        Using ActDoc.LockDocument
            ' This is the transaction that the single-id overload and its GetObject calls pick up
            ' through TopTransaction. The per-entity edits, swaps, rebuilds and erasures therefore
            ' all commit in one step.
            Using DsTrn = ActDbs.TransactionManager.StartTransaction()

                For Each ObjOid As ObjectId In OidCol
                    ' Ids already erased in the drawing are skipped. The single-id overload also
                    ' rejects ids that are not valid.
                    If Not ObjOid.IsErased Then ObjectUpdate(ObjOid)
                Next

                ' Swaps run only after every entity has been processed, so each replacement curve
                ' has been built and styled before it takes over the original id.
                For Each TxrIds As KeyValuePair(Of ObjectId, ObjectId) In SwpDic
                    Dim Orin As ObjectId = TxrIds.Key
                    Dim SwpId As ObjectId = TxrIds.Value
                    ' SwapIdWith needs the object open for write.
                    Dim SwpEnt = CType(DsTrn.GetObject(SwpId, OpenMode.ForWrite), Entity)
                    ' The id is recorded before the swap. Afterwards the new geometry holds the
                    ' original id, and the recorded id belongs to the old object, so the erase
                    ' loop removes the old geometry while references to the original id now reach
                    ' the new curve. The two True flags also swap extended data and extension
                    ' dictionaries.
                    DelLst.Add(SwpEnt.ObjectId) : SwpEnt.SwapIdWith(Orin, True, True)
                Next

                ' Runs after the swap loop, so the rebuild works on the swapped curves. Surfaces
                ' that are not TinSurface are read and skipped.
                For Each SurOid As ObjectId In SurLst
                    Dim SurObj = CType(DsTrn.GetObject(SurOid, OpenMode.ForRead), Surface)
                    If TypeOf SurObj Is TinSurface Then
                        Dim TinSur As TinSurface = CType(SurObj, TinSurface)
                        ' Opened for read above, so it has to be upgraded before the snapshot
                        ' calls can modify the surface.
                        TinSur.UpgradeOpen()
                        ' A snapshot is created when none exists, so RebuildSnapshot always has
                        ' one to work on. Then the surface itself is rebuilt.
                        If Not TinSur.HasSnapshot Then TinSur.CreateSnapshot()
                        TinSur.RebuildSnapshot()
                        TinSur.Rebuild()
                    End If
                Next

                SurLst.Clear()

                ' Erasure comes last, after the swaps and rebuilds. Ids queued by the "FLO" case
                ' and the ids freed by the swaps are removed in the same transaction.
                For Each DelOid As ObjectId In DelLst
                    ObjectErase(ActDbs, DelOid)
                Next

                ' Nothing reaches the drawing until this commit.
                DsTrn.Commit()

            End Using
        End Using
        ' The regen and screen update run after the transaction has closed, so the display shows
        ' the committed state.
        Application.DocumentManager.MdiActiveDocument.Editor.Regen() : Application.UpdateScreen()
        AppUpdLst.Clear()
        AppUpdAct = False
    End Sub

    ''' <summary>
    ''' Updates one tagged entity inside the transaction already open on the active database, which
    ''' it takes from TopTransaction. The entity is opened for write and its "DSCT_UPDATE" xdata is
    ''' read as an array. Element 0 is the registered application name and element 1 is the code
    ''' that picks the case below; the remaining elements are parameters that each case reads at its
    ''' own fixed indexes. A code that matches no case leaves the entity unchanged.
    ''' </summary>
    Public Shared Sub ObjectUpdate(ByVal ObjOid As ObjectId)
        If ObjOid.IsValid Then
            Dim DsTrn As Transaction = ActDbs.TransactionManager.TopTransaction
            Dim DsObj = CType(DsTrn.GetObject(ObjOid, OpenMode.ForWrite), Entity)
            Dim XdcDat = DsObj.GetXDataForApplication("DSCT_UPDATE").AsArray
            ' Element 0 of the xdata array is the application-name entry, so the dispatch code
            ' sits at index 1.
            Select Case CType(XdcDat(1).Value, String)
                ' Geo-position markers are handled only when the xdata has exactly four elements
                ' and the drawing has a coordinate-system code. Element 2 is passed to
                ' TransformPoint in the same slot where the "AC2" case passes a coordinate-system
                ' code. Element 3 and the transformed marker position then go to TemplateUpdate,
                ' whose result replaces the marker text.
                Case "AC1"  'Geo-Markers
                    If XdcDat.Length = 4 Then
                        ' DwgCodeGet supplies the drawing's own code, which TransformPoint
                        ' receives as the source system. When GenStrings.IsValid rejects it, the
                        ' marker is left alone.
                        Dim ObjCrs As String = DwgCodeGet()
                        If GenStrings.IsValid(ObjCrs) Then
                            Dim ObjTmp As String = CType(XdcDat(2).Value, String)
                            Dim ObjPos As String = CType(XdcDat(3).Value, String)
                            Dim MrkPnt = CType(DsObj, GeoPositionMarker)
                            Dim PojPos As Point3d = TransformPoint(ObjCrs, ObjTmp, MrkPnt.Position)
                            MrkPnt.Text = TemplateUpdate(ObjPos, ObjTmp, PojPos, AppAltDec)
                        End If
                    End If
                ' For COGO points, this fills the double UDPs of the classification named in
                ' ClsNam with the point's location transformed into other coordinate systems.
                ' Nothing happens when the classification is absent or the drawing code is not
                ' valid.
                Case "AC2"  'UDPs

                    If TypeOf DsObj Is CogoPoint Then
                        Dim CgoPnt As CogoPoint = CType(DsObj, CogoPoint)
                        Dim ObjCrs As String = DwgCodeGet()
                        If GenStrings.IsValid(ObjCrs) Then
                            Dim ClsNam As String = "C3DTools.AltCoord"
                            Dim ClsOpj As UDPClassification = Nothing
                            Dim ClsCol As UDPClassificationCollection = UDPClassificationCollection.GetPointUDPClassifications(ActDbs)
                            If ClsCol.Contains(ClsNam) Then
                                ClsOpj = ClsCol.Item(ClsNam)
                                ' Each UDP name is read as "<system>_<component>". For example,
                                ' "ABC_Easting" receives the X of the location transformed into
                                ' system ABC. With data type Coordinate it receives X as is, and
                                ' with Longitude it receives ToRadians of X.
                                For IndUdp As Integer = 0 To ClsOpj.UDPs.Count - 1
                                    ' The cast assumes every UDP in this classification is a
                                    ' UDPDouble.
                                    Dim UdpIdv = CType(ClsOpj.UDPs.Item(IndUdp), UDPDouble)
                                    ' Only the first two parts after splitting on "_" are used.
                                    ' Part 0 is the target system and part 1 is the component.
                                    Dim IdvNam As New List(Of String)(UdpIdv.Name.Split("_"c))
                                    ' A UDP whose system matches the drawing's own code, compared
                                    ' without case, is skipped, so no transform to the same system
                                    ' is done.
                                    If Not IdvNam.Item(0).ToUpper.Equals(ObjCrs.ToUpper) Then
                                        Dim PojPnt = TransformPoint(ObjCrs, IdvNam.Item(0), CgoPnt.Location)
                                        ' An unknown component name writes nothing, and so does
                                        ' Northing or Easting with a data type other than the two
                                        ' listed for it. Elevation is written from Z whatever its
                                        ' data type.
                                        Select Case IdvNam.Item(1)
                                            Case "Northing"
                                                If UdpIdv.DataType = AttributeTypeInfoDoubleDataType.Coordinate Then
                                                    CgoPnt.SetUDPValue(UdpIdv, PojPnt.Y)
                                                ElseIf UdpIdv.DataType = AttributeTypeInfoDoubleDataType.Latitude Then
                                                    CgoPnt.SetUDPValue(UdpIdv, ToRadians(PojPnt.Y))
                                                End If
                                            Case "Easting"
                                                If UdpIdv.DataType = AttributeTypeInfoDoubleDataType.Coordinate Then
                                                    CgoPnt.SetUDPValue(UdpIdv, PojPnt.X)
                                                ElseIf UdpIdv.DataType = AttributeTypeInfoDoubleDataType.Longitude Then
                                                    CgoPnt.SetUDPValue(UdpIdv, ToRadians(PojPnt.X))
                                                End If
                                            Case "Elevation"
                                                CgoPnt.SetUDPValue(UdpIdv, PojPnt.Z)
                                        End Select
                                    End If
                                Next
                            End If
                        End If
                    End If

                Case "CLM"  'Columns
                ' Rebuilds linked offset curves from a second xdata block, "DSCT_FEALNKOFS", laid
                ' out as name, version, source handle, count N and then N triples of station,
                ' offset and hex handle, starting at index 4. Each triple whose handle resolves
                ' builds a new curve from this entity, and that curve is queued to replace the
                ' linked curve.
                Case "FLO"  'Links
                    Dim LnkDat = DsObj.GetXDataForApplication("DSCT_FEALNKOFS")
                    If LnkDat IsNot Nothing Then
                        Dim LenFea = CType(DsObj, Curve)
                        ' Only version "1.0" of the layout is read. Any other version skips the
                        ' offsets, but the surface collection below still runs.
                        If LnkDat.AsArray(1).Value = "1.0" Then
                            Dim SrcHan = CType(LnkDat.AsArray(2).Value, String)
                            Dim OfsDis = CType(LnkDat.AsArray(3).Value, Integer)
                            ' OfsCnt points at the first element of the current triple. With N = 2
                            ' it reads indexes 4 to 6, then 7 to 9, and ends at 10.
                            Dim OfsCnt = 4
                            For OfsInd As Integer = 1 To OfsDis
                                Dim StaAlg As Double = CType(LnkDat.AsArray(OfsCnt + 0).Value, Double)
                                Dim OfsAlg As Double = CType(LnkDat.AsArray(OfsCnt + 1).Value, Double)
                                Dim HexHan As String = LnkDat.AsArray(OfsCnt + 2).Value.ToString
                                ' The stored handle is hexadecimal text, so "1A3" parses to 419. A
                                ' handle of zero means no linked curve, and that triple is
                                ' skipped.
                                Dim HanLng As Long = Long.Parse(HexHan, Globalization.NumberStyles.HexNumber)
                                If HanLng > 0 Then
                                    ' createIfNotFound is False, so an unknown handle is not
                                    ' turned into a new id.
                                    Dim FeaOid As ObjectId = ActDbs.GetObjectId(False, New Handle(HanLng), 0)
                                    Dim LinFea = CType(FeaOid.GetObject(OpenMode.ForRead), Entity)
                                    ' SupExtCurve.Offsets builds the new geometry from this
                                    ' entity, the stored source handle, the station and the
                                    ' offset, and returns the ids it created.
                                    Dim LenLst As List(Of ObjectId) = SupExtCurve.Offsets(LenFea, SrcHan, StaAlg, OfsAlg)
                                    ' Only an unambiguous result of exactly one curve is used.
                                    ' That curve takes the linked curve's colour, layer and
                                    ' linetype so the swap keeps its look. Any other number of
                                    ' results is queued for erasure, and the linked curve stays as
                                    ' it was.
                                    If LenLst.Count = 1 Then
                                        Dim LenFit As ObjectId = LenLst(0)
                                        Dim FitFea = CType(LenFit.GetObject(OpenMode.ForWrite), Curve)
                                        FitFea.Color = LinFea.Color
                                        FitFea.LayerId = LinFea.LayerId
                                        FitFea.LinetypeId = LinFea.LinetypeId
                                        ' A target handle is regenerated only once per
                                        ' batch; a second new curve for it is erased.
                                        If SwpDic.ContainsKey(FeaOid) Then
                                            DelLst.Add(LenLst(0))
                                        Else
                                            SwpDic.Add(FeaOid, LenLst(0))
                                        End If
                                    Else
                                        DelLst.AddRange(LenLst.ToArray)
                                    End If
                                End If
                                ' Moves to the next triple.
                                OfsCnt += 3
                            Next
                        End If
                    End If
                    ' For feature lines, every surface that SurfaceIds reports is queued for a
                    ' rebuild, whether or not offsets were processed.
                    If TypeOf DsObj Is FeatureLine Then
                        Dim FeaLin As FeatureLine = CType(DsObj, FeatureLine)
                        For Each SurOid As ObjectId In SurfaceIds(FeaLin)
                            SurLst.CheckAdd(SurOid)
                        Next
                    End If
                ' Element 2 holds a hex handle of another object. That object is updated through a
                ' recursive call in the same transaction, and this entity itself is not changed.
                Case "FL1"  'Field Object
                    Dim FldRef As String = XdcDat(2).Value.ToString
                    Dim FldHan As Long = Long.Parse(FldRef, Globalization.NumberStyles.HexNumber)
                    Dim FldOid As ObjectId = ActDbs.GetObjectId(False, New Handle(FldHan), 0)
                    ' The recursive call repeats the IsValid check and reads the target's own
                    ' update code.
                    ObjectUpdate(FldOid)
                ' Updates fields through FieldUpdate. On a block reference, each attribute
                ' reference that has fields is opened for write and updated. Any other entity is
                ' updated only if it has fields itself.
                Case "FU1"  'Fields
                    If TypeOf (DsObj) Is BlockReference Then
                        Using BlkRef = CType(DsObj, BlockReference)
                            For Each AttRef As ObjectId In BlkRef.AttributeCollection
                                Using AttDef = CType(AttRef.GetObject(OpenMode.ForWrite), AttributeReference)
                                    If AttDef.HasFields Then FieldUpdate(AttDef)
                                End Using
                            Next
                        End Using
                    ElseIf DsObj.HasFields Then
                        FieldUpdate(DsObj)
                    End If
                ' Rebuilds a linetype legend table. It collects the linetypes used in model space,
                ' with ByLayer resolved through the entity's layer, sorts them, and makes sure a
                ' sample block exists for each one. It then resizes the table to one row per
                ' linetype and fills the columns by their names. Element 2 is the block-name
                ' prefix, element 3 the size passed to SetBlock, and element 4 the linetype scale
                ' of the sample line.
                Case "LL1"  'Linetypes
                    If TypeOf DsObj Is Table Then
                        Dim StrTbl As Table = CType(DsObj, Table)
                        Dim TblSoc As String = CType(XdcDat(2).Value, String)
                        Dim TblHgt As Single = CType(XdcDat(3).Value, Single)
                        Dim TblRat As Single = CType(XdcDat(4).Value, Single)
                        Dim LtpDic As Dictionary(Of String, String) = BlockCommentDict(ActDbs, False, False)
                        Dim DefDic As Dictionary(Of String, String) = LtypeCommentDict(ActDbs, False)
                        Dim MspBtr As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                        Dim LtpSrt As New SortedDictionary(Of String, String)
                        For Each MspOid As ObjectId In MspBtr
                            Dim MspEnt = CType(MspOid.GetObject(OpenMode.ForRead), Entity)
                            Dim EntLtp As String = MspEnt.Linetype
                            ' Entities set to ByLayer, in any letter case, are listed under their
                            ' layer's linetype instead, so the legend shows real linetype names.
                            If EntLtp.ToUpper = "BYLAYER" Then
                                Dim LayLtp = CType((MspEnt.LayerId.GetObject(OpenMode.ForRead)), LayerTableRecord)
                                Dim LtpRec = CType(LayLtp.LinetypeObjectId.GetObject(OpenMode.ForRead), LinetypeTableRecord)
                                EntLtp = LtpRec.Name
                            End If
                            ' The first entity with a given linetype adds the entry. The
                            ' description comes from LtypeCommentDict, looked up by that name.
                            If Not LtpSrt.ContainsKey(EntLtp) Then
                                LtpSrt.Add(EntLtp, DefDic(EntLtp))
                            End If
                        Next

                        ' Remove does nothing when no "ByLayer" key is present.
                        LtpSrt.Remove("ByLayer")
                        Dim BtrTbl = CType(ActDbs.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)

                        For Each LtpRec As KeyValuePair(Of String, String) In LtpSrt
                            ' Block names are the prefix plus the linetype, both upper-cased.
                            ' Prefix "lt_" with "Dashed" gives "LT_DASHED". The table later refers
                            ' to "lt_Dashed", which still finds the block because AutoCAD symbol
                            ' names ignore case.
                            Dim BlkNam As String = TblSoc.ToUpper & LtpRec.Key.ToUpper
                            ' Both branches leave the block holding one line built by AddLine with
                            ' the arguments 0, 0, 10, 0. An existing block is emptied first, so a
                            ' changed scale or linetype replaces the old sample.
                            If Not BtrTbl.Has(BlkNam) Then
                                Dim BtrOid As ObjectId = BlockAdd(ActDbs, BlkNam)
                                Dim BtrRec = CType(BtrOid.GetObject(OpenMode.ForWrite), BlockTableRecord)
                                Dim LinOid As ObjectId = BtrRec.AddLine(0, 0, 10, 0)
                                Dim LinMem = CType(LinOid.GetObject(OpenMode.ForWrite), Line)
                                LinMem.Linetype = LtpRec.Key : LinMem.LinetypeScale = TblRat
                            Else
                                Dim BtrRec = BlockRecByName(ActDbs, BlkNam, OpenMode.ForWrite)
                                BtrRec.EmptyContents(Nothing)
                                Dim LinOid As ObjectId = BtrRec.AddLine(0, 0, 10, 0)
                                Dim LinMem = CType(LinOid.GetObject(OpenMode.ForWrite), Line)
                                LinMem.Linetype = LtpRec.Key : LinMem.LinetypeScale = TblRat
                            End If
                        Next

                        ' Rows are written from FirstRow in the sorted key order, one row per
                        ' linetype.
                        StrTbl.SetDataRowCount(LtpSrt.Count, 1)
                        Dim RowInd As Integer = StrTbl.FirstRow
                        For Each LtpRec As KeyValuePair(Of String, String) In LtpSrt
                            For CelInd As Integer = 0 To StrTbl.Columns.Count - 1
                                ' Cells are placed by column name. Only the "Example", "Name" and
                                ' "Description" columns are written, and other columns keep their
                                ' content.
                                Select Case StrTbl.Columns.Item(CelInd).Name
                                    Case "Example"
                                        SetBlock(StrTbl, RowInd, CelInd, TblSoc & LtpRec.Key, TblHgt)
                                    Case "Name"
                                        StrTbl.Cells.Item(RowInd, CelInd).Value = LtpRec.Key
                                    Case "Description"
                                        StrTbl.Cells.Item(RowInd, CelInd).Value = LtpRec.Value
                                End Select
                            Next : RowInd += 1
                        Next : StrTbl.GenerateLayout()
                    End If
                ' Re-fits a parcel segment to the COGO points referenced by its xdata. Arcs and
                ' lines are told apart by their runtime class name, and other classes are left
                ' unchanged.
                Case "PLG"  'Parcel
                    If ObjOid.ObjectClass.Name = "AcDbArc" Then
                        Using ArcObj As Arc = CType(ObjOid.GetObject(OpenMode.ForWrite), Arc)
                            Dim XdcObj = DsObj.GetXDataForApplication("DSCT_UPDATE").AsArray
                            Dim ArcTyp As String = CType(XdcObj(2).Value, String)
                            ' For arcs, elements 3 to 5 reference the start, intermediate and end
                            ' points through ObjMix2Oid.
                            Dim OidSta As ObjectId = SupExtObjectId.ObjMix2Oid(XdcObj(3).Value)
                            Dim OidInt As ObjectId = SupExtObjectId.ObjMix2Oid(XdcObj(4).Value)
                            Dim OidEnd As ObjectId = SupExtObjectId.ObjMix2Oid(XdcObj(5).Value)
                            Dim CogSta, CogInt, CogEnd As Point3d
                            ' Locations are read only when all three ids are valid. Otherwise the
                            ' Point3d variables keep their default value, and the validity test
                            ' below decides whether the arc is changed.
                            If OidSta.IsValid AndAlso OidInt.IsValid AndAlso OidEnd.IsValid Then
                                Dim PntSta = CType(OidSta.GetObject(OpenMode.ForRead), CogoPoint)
                                CogSta = PntSta.Location
                                Dim PntInt = CType(OidInt.GetObject(OpenMode.ForRead), CogoPoint)
                                CogInt = PntInt.Location
                                Dim PntEnd = CType(OidEnd.GetObject(OpenMode.ForRead), CogoPoint)
                                CogEnd = PntEnd.Location
                            End If
                            If CogSta.IsValid AndAlso CogInt.IsValid AndAlso CogEnd.IsValid Then
                                ' The three locations, each passed through Flattened(0), define a
                                ' temporary three-point CircularArc3d whose centre, normal, radius
                                ' and angles are copied into the entity.
                                Using TmpArc As New CircularArc3d(CogSta.Flattened(0), CogInt.Flattened(0), CogEnd.Flattened(0))
                                    ' CircularArc3d measures its angles from its own
                                    ' ReferenceVector. AngleOnPlane gives that vector's angle in
                                    ' the arc's plane, and adding it converts the angles to the
                                    ' Arc entity's convention. With a reference angle of π/2 and a
                                    ' StartAngle of 0.5, the entity gets 0.5 + π/2.
                                    Dim RotAng As Double = TmpArc.ReferenceVector.AngleOnPlane(New Plane(TmpArc.Center, TmpArc.Normal))
                                    ArcObj.Center = TmpArc.Center : ArcObj.Normal = TmpArc.Normal
                                    ArcObj.StartAngle = TmpArc.StartAngle + RotAng : ArcObj.EndAngle = TmpArc.EndAngle + RotAng : ArcObj.Radius = TmpArc.Radius
                                End Using
                            End If
                        End Using
                    ElseIf ObjOid.ObjectClass.Name = "AcDbLine" Then
                        ' For lines, elements 2 and 3 reference the start and end points. Both
                        ' ends move to the points' 3D locations only when both locations pass the
                        ' validity test.
                        Using LinObj As Line = CType(ObjOid.GetObject(OpenMode.ForWrite), Line)
                            Dim XdcObj = DsObj.GetXDataForApplication("DSCT_UPDATE").AsArray
                            Dim OidSta As ObjectId = SupExtObjectId.ObjMix2Oid(XdcObj(2).Value)
                            Dim OidEnd As ObjectId = SupExtObjectId.ObjMix2Oid(XdcObj(3).Value)
                            Dim CogSta, CogEnd As Point3d
                            If OidSta.IsValid AndAlso OidEnd.IsValid Then
                                Dim PntSta = CType(OidSta.GetObject(OpenMode.ForRead), CogoPoint)
                                CogSta = PntSta.Location
                                Dim PntEnd = CType(OidEnd.GetObject(OpenMode.ForRead), CogoPoint)
                                CogEnd = PntEnd.Location
                            End If
                            If CogSta.IsValid AndAlso CogEnd.IsValid Then LinObj.StartPoint = CogSta : LinObj.EndPoint = CogEnd
                        End Using
                    End If
                ' Labels a COGO point with its station and offset on the alignment referenced by
                ' element 2. Results go into the string and double UDPs of the classification
                ' named in ClsNam. Entities that are not COGO points, and points for which
                ' StationOffset returns False, are left unchanged.
                Case "SO1"  'Stations
                    Dim StaTxt As Object = XdcDat(2).Value
                    Dim StaOid As ObjectId = SupExtObjectId.ObjMix2Oid(StaTxt)
                    If TypeOf DsObj Is CogoPoint Then
                        Dim StaPnt As CogoPoint = CType(DsObj, CogoPoint)
                        Dim StaAlg As Double, OfsAlg As Double
                        ' StationOffset gets the northing (Y) before the easting (X) and returns
                        ' the station and signed offset through the two ByRef variables.
                        If Alignments.StationOffset(StaOid, StaPnt.Location.Y, StaPnt.Location.X, StaAlg, OfsAlg) Then
                            Dim StaLab As String = StaAlg.ToString(MapDefault.AliStaFmt)
                            ' The label uses the absolute offset in the drawing's linear-unit
                            ' format, so only the side marker below carries the sign. The signed
                            ' value is still written to the OfsDbl UDP.
                            Dim OfsLab As String = Abs(OfsAlg).ToString(ActDbs.Lunits.FormatStr(False))
                            Dim StaOut As String = MapDefault.AliStaTpl.Replace("[ST]", StaLab)
                            Dim ObfLab As String = MapDefault.AliOfsTpl.Replace("[OF]", OfsLab)
                            ' "L/R" is checked first, so a template holding both markers has only
                            ' "L/R" replaced. An offset of -3.25 with template "[OF] L/R" gives
                            ' "3.25 L", given that the unit format shows two decimals. A zero
                            ' offset drops the marker and leaves the space before it.
                            If ObfLab.Contains("L/R") Then
                                Select Case OfsAlg
                                    Case 0 : ObfLab = ObfLab.Replace("L/R", "")
                                    Case Is < 0 : ObfLab = ObfLab.Replace("L/R", "L")
                                    Case Is > 0 : ObfLab = ObfLab.Replace("L/R", "R")
                                End Select
                            ElseIf ObfLab.Contains("+/-") Then
                                Select Case OfsAlg
                                    Case 0 : ObfLab = ObfLab.Replace("+/-", "")
                                    Case Is < 0 : ObfLab = ObfLab.Replace("+/-", "-")
                                    Case Is > 0 : ObfLab = ObfLab.Replace("+/-", "+")
                                End Select
                            End If

                            Dim ClsNam As String = "C3DTools.Alignment"
                            Dim ClsOpj As UDPClassification = Nothing
                            Dim ClsCol As UDPClassificationCollection = UDPClassificationCollection.GetPointUDPClassifications(ActDbs)
                            If ClsCol.Contains(ClsNam) Then
                                ClsOpj = ClsCol.Item(ClsNam)
                                For IndUdp As Integer = 0 To ClsOpj.UDPs.Count - 1
                                    Dim UdpIdv = ClsOpj.UDPs.Item(IndUdp)
                                    ' UDPs are matched by exact name. "Station" and "Offset" get
                                    ' the formatted strings, "StaDbl" and "OfsDbl" get the raw
                                    ' doubles, and any other UDP in the class is left alone.
                                    Select Case UdpIdv.Name
                                        Case "Station"
                                            Dim UdpStr = CType(UdpIdv, UDPString)
                                            StaPnt.SetUDPValue(UdpStr, StaOut)
                                        Case "Offset"
                                            Dim UdpStr = CType(UdpIdv, UDPString)
                                            StaPnt.SetUDPValue(UdpStr, ObfLab)
                                        Case "StaDbl"
                                            Dim UdpDbl = CType(UdpIdv, UDPDouble)
                                            StaPnt.SetUDPValue(UdpDbl, StaAlg)
                                        Case "OfsDbl"
                                            Dim UdpDbl = CType(UdpIdv, UDPDouble)
                                            StaPnt.SetUDPValue(UdpDbl, OfsAlg)
                                    End Select
                                Next
                            End If
                        End If
                    End If
                ' Rebuilds a symbol schedule table. Element 2 set to "Y" counts block inserts in
                ' model space, element 3 set to "Y" adds the counts from Points.GetSymbols, and
                ' element 4, if present, is the symbol scale passed to SetBlock.
                Case "ST1"  'Scheduled
                    If TypeOf DsObj Is Table Then
                        Dim ExpTbl As Table = CType(DsObj, Table)
                        Dim SchTyp As String = CType(XdcDat(2).Value, String)
                        Dim SchChk As String = CType(XdcDat(3).Value, String)
                        ' Xdata with only four elements still works and gives a scale of 0.0.
                        Dim SchScl As Double = 0.0 : If XdcDat.Length > 4 Then SchScl = CType(XdcDat(4).Value, Double)
                        Dim BlkDes As Dictionary(Of String, String) = BlockCommentDict(ActDbs, False, False)
                        Dim MspBtr As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                        Dim ExpDic As New SortedDictionary(Of String, Integer)
                        If SchTyp = "Y" Then
                            Dim InsDic As Dictionary(Of String, Integer) = InsertCounts(MspBtr)
                            For Each InsRec As KeyValuePair(Of String, Integer) In InsDic
                                ' Counts from both sources add up under one name. Five "TREE"
                                ' inserts plus three "TREE" symbols from points give one row with
                                ' 8.
                                If Not ExpDic.ContainsKey(InsRec.Key) Then ExpDic.Add(InsRec.Key, InsRec.Value) Else ExpDic(InsRec.Key) += InsRec.Value
                            Next
                        End If
                        If SchChk = "Y" Then
                            Dim BlkDic As Dictionary(Of String, Integer) = Points.GetSymbols
                            For Each SymRec As KeyValuePair(Of String, Integer) In BlkDic
                                If Not ExpDic.ContainsKey(SymRec.Key) Then ExpDic.Add(SymRec.Key, SymRec.Value) Else ExpDic(SymRec.Key) += SymRec.Value
                            Next
                        End If
                        ' One data row per distinct name, filled in sorted name order from
                        ' FirstRow.
                        ExpTbl.SetDataRowCount(ExpDic.Count, 1)
                        Dim RowInd As Integer = ExpTbl.FirstRow
                        For Each InsCnt As KeyValuePair(Of String, Integer) In ExpDic
                            For CelInd As Integer = 0 To ExpTbl.Columns.Count - 1
                                Select Case ExpTbl.Columns.Item(CelInd).Name
                                    Case "Symbol"
                                        SetBlock(ExpTbl, RowInd, CelInd, InsCnt.Key, SchScl)
                                    Case "Name"
                                        ExpTbl.Cells.Item(RowInd, CelInd).Value = InsCnt.Key
                                    Case "Count"
                                        ExpTbl.Cells.Item(RowInd, CelInd).Value = InsCnt.Value
                                    Case "Description"
                                        ' The description cell is written only when
                                        ' BlockCommentDict has an entry for the name, so names
                                        ' without a comment keep whatever the cell held.
                                        If BlkDes.ContainsKey(InsCnt.Key) Then ExpTbl.Cells.Item(RowInd, CelInd).Value = BlkDes(InsCnt.Key)
                                End Select
                            Next : RowInd += 1
                        Next

                    End If


                ' Regenerates text laid along a curve inside an anonymous-style block reference.
                ' Elements 2 to 8 fill TextParameters. The block's position is snapped to the
                ' nearest curve, the curve is picked, and the block definition is rebuilt from
                ' DrwTxtAlong.Text. If no single curve is found, the block's content is replaced
                ' by one MText holding the raw string.
                Case "TAO"  'DrawText
                    Dim TxtBol As Boolean = False
                    Dim DrwObj = New DrwTxtAlong.TextParameters With
                     {.DrwStr = CStr(XdcDat(2).Value),
                      .LinPos = CType(XdcDat(3).Value, Int16),
                      .SpcFac = CSng(XdcDat(4).Value),
                      .TxtHgt = CSng(XdcDat(5).Value),
                      .TxtSty = SupExtObjectId.ObjMix2Oid(XdcDat(6).Value.ToString),
                      .TxtRev = CType(XdcDat(7).Value, Int16),
                      .VerOfs = CType(XdcDat(8).Value, Single)}

                    Dim BlkRef = CType(DsObj, BlockReference)
                    Dim BtrRec = CType(BlkRef.BlockTableRecord.GetObject(OpenMode.ForWrite), BlockTableRecord)
                    ' GetOsnap with "_nea" moves the stored block position onto the nearest
                    ' geometry. The curve is searched around that snapped point.
                    Dim InsPnt As Point3d = GetOsnap(ActEdt, BlkRef.Position, "_nea", True)
                    ' The search box reaches 0.1 drawing units on each side of the snapped point,
                    ' so it is a 0.2 by 0.2 square.
                    Dim CurMin As New Point3d(InsPnt.X - 0.1, InsPnt.Y - 0.1, InsPnt.Z)
                    Dim CurMax As New Point3d(InsPnt.X + 0.1, InsPnt.Y + 0.1, InsPnt.Z)
                    Dim CurExt As New Extents3d(CurMin, CurMax)

                    Dim SerTvc As New List(Of TypedValue)
                    ' DxfCode.Start with CurveSelect limits the crossing selection to the entity
                    ' types named in CurveSelect.
                    SerTvc.Add(New TypedValue(DxfCode.Start, CurveSelect))
                    Dim Sfilt = New SelectionFilter(SerTvc.ToArray)
                    Dim CurSel = ActEdt.SelectCrossingWindow(CurExt.MinPoint, CurExt.MaxPoint, Sfilt)
                    If CurSel.Value IsNot Nothing Then
                        ' Text is drawn only when exactly one curve crosses the box. Zero or
                        ' several curves fall through to the MText fallback.
                        If CurSel.Value.GetObjectIds.Length = 1 Then
                            EmptyContents(BtrRec, Nothing)
                            Dim CurOid As ObjectId = CurSel.Value.GetObjectIds(0)
                            Dim CurObj As Curve = CType(CurOid.GetObject(OpenMode.ForRead), Curve)
                            Dim NewCol As List(Of DBText) = DrwTxtAlong.Text(CurObj, InsPnt, DrwObj)
                            ' The vector from the block position to the origin turns world text
                            ' into block-local geometry. With the block at (100,50,0), text placed
                            ' at (103,52) is stored at (3,2), and an unscaled, unrotated insert
                            ' shows it back at (103,52).
                            Dim BlkTrn As Vector3d = BlkRef.Position.GetVectorTo(New Point3d)
                            For Each NewObj In NewCol
                                NewObj.TransformBy(Matrix3d.Displacement(BlkTrn))
                                BtrRec.AppendEntity(NewObj)
                                ' Each new DBText is registered with the batch transaction, so it
                                ' commits or rolls back with the rest of the update.
                                DsTrn.AddNewlyCreatedDBObject(NewObj, True)
                            Next
                            SupExtEntity.Update(BlkRef)
                            TxtBol = True
                        End If
                    End If
                    ' The fallback also empties the block first, so no text from an earlier run is
                    ' left behind.
                    If Not TxtBol Then
                        EmptyContents(BtrRec, Nothing)
                        Dim NewOid As ObjectId = SupExtBlockRec.AddMtext(BtrRec, New Point3d, 0, AttachmentPoint.TopLeft, DrwObj.DrwStr)
                        Dim NewMtx = CType(NewOid.GetObject(OpenMode.ForWrite), MText)
                        NewMtx.TextHeight = DrwObj.TxtHgt
                        NewMtx.TextStyleId = DrwObj.TxtSty
                        SupExtEntity.Update(BlkRef)
                    End If
            End Select
            DsObj.Dispose()
        End If
    End Sub


#End Region

#Region "TorneTix"
    ''' <summary>
    ''' AutoLISP function that builds a TIN surface from point files and returns T on success and
    ''' nil otherwise. Paths occupy elements 1 through Length-5, the last three elements are the
    ''' surface name and two corner points, and elements 0 and Length-4 are not read. With two
    ''' paths, Length is 7: the paths are at 1 and 2, the name at 4 and the corners at 5 and 6.
    ''' </summary>
    <LispFunction("dsmw_maketin")>
    Public Shared Function dsmw_makesurface(ByVal ArgBuf As ResultBuffer) As ResultBuffer
        Dim BolRes As Boolean = False
        Dim SurExt As New Extents3d()
        Dim FilPth As New List(Of String)
        Dim ArgArg = ArgBuf.AsArray
        Dim TinNam As String = CType(ArgArg(ArgArg.Length - 3).Value, String)
        Dim TinMin As Point3d = CType(ArgArg(ArgArg.Length - 2).Value, Point3d)
        Dim TinMax As Point3d = CType(ArgArg(ArgArg.Length - 1).Value, Point3d)
        For ArgInd As Integer = 1 To ArgArg.Length - 5
            Dim Surfil As String = CType(ArgArg(ArgInd).Value, String)
            ' Forward slashes are turned into backslashes before the existence test. Paths that do
            ' not exist are dropped silently.
            Surfil = Surfil.Replace("/", "\")
            If File.Exists(Surfil) Then
                FilPth.Add(Surfil)
            End If
        Next
        ' When no listed file exists, no surface is attempted and nil is returned.
        If FilPth.Count > 0 Then
            Dim SurPts As List(Of Point3d) = Surfaces.QuickCollect(FilPth)
            If TinMin.IsValid AndAlso TinMax.IsValid Then
                ' Extents3d grows to fit both corners, so the corners can be given in either
                ' order. Points are clipped through InteriorPts only when both corners are valid.
                Dim TinExt As New Extents3d : TinExt.AddPoint(TinMin) : TinExt.AddPoint(TinMax)
                SurPts = InteriorPts(SurPts, TinExt)
            End If
            ' QuickMakeTin runs only when points remain after clipping, and its Boolean result
            ' decides the return value.
            If SurPts.Count > 0 Then BolRes = Surfaces.QuickMakeTin(SurPts, TinNam)
        End If
        If BolRes = True Then Return New ResultBuffer(New TypedValue(LispDataType.T_atom)) Else Return New ResultBuffer(New TypedValue(LispDataType.Nil))
    End Function
#End Region

#Region "TorneTix"
    <CommandMethod("AboutTorneTix")>
    Public Shared Sub AppShoAbo()
        ' Shows the about dialog modally, with no license check.
        Application.ShowModalDialog(New AppAbout())
    End Sub

    <CommandMethod("AppShoHlp")>
    Public Shared Sub AppShoHlp()
        ' Opens help with the "@support" argument passed to ShowHelp.
        ShowHelp(ActEdt, "@support")
    End Sub

    <CommandMethod("GMCLEAR")>
    Public Shared Sub GMCLEAR()
        ' Calls DrawClear on the active editor. No license check is made.
        DrawClear(ActEdt)
    End Sub

    ''' <summary>
    ''' Reloads the add-in's menu file through late-bound COM calls on AcadApplication. A loaded
    ''' menu group with the matching name, compared without case, is unloaded first. The .cuix file
    ''' is then loaded from the assembly's folder, and each of its menus is inserted into the menu
    ''' bar at index 99.
    ''' </summary>
    <CommandMethod("GMCUI")>
    Public Shared Sub GMCUI()
        Dim MnuGrp As Object = Nothing
        For Each MnuIte As Object In Application.AcadApplication.MenuGroups
            ' Only the first matching group is taken.
            If MnuIte.Name.ToUpper = "C3DTools".ToUpper Then MnuGrp = MnuIte : Exit For
        Next
        ' Unloading first keeps the following Load from meeting a group of the same name that is
        ' already loaded.
        If MnuGrp IsNot Nothing Then MnuGrp.Unload()

        ' DirectoryPath is the folder of the running assembly, so the .cuix file is expected next
        ' to the DLL.
        Dim MnuBas As String = My.Application.Info.DirectoryPath & "\"
        MnuGrp = Application.AcadApplication.MenuGroups.Load(MnuBas & "C3DTools.cuix")
        For Each WksMnu As Object In MnuGrp.Menus
            WksMnu.InsertInMenuBar(99)
        Next
    End Sub

    <CommandMethod("GMGETKEY")>
    Public Shared Sub GMGETKEY()
        ' The key is the string that GetMacAddress returns. When GenStrings.IsValid accepts it, it
        ' is copied to the clipboard and also shown as the message box title. Otherwise only a
        ' failure message appears.
        Dim MacAdd As String = GenSystem.GetMacAddress()
        If GenStrings.IsValid(MacAdd) Then
            Clipboard.SetText(MacAdd)
            MsgBox("Key Copied To Clipboard ... Ready To Paste", MsgBoxStyle.Exclamation, MacAdd)
        Else

            MsgBox("Unable To Obtain Key ... Failed !!!", MsgBoxStyle.Critical)
        End If
    End Sub
#End Region

#Region "Alignment Module"

    ''' <summary>
    ''' Every Alignment command calls SysLicValidate with 16, except AliSetPrp, which passes 0. Each
    ''' command then opens its dialog or calls its AliCmdUtils helper only if that check returns
    ''' True.
    ''' </summary>
    <CommandMethod("AliBlkPlc")>
    Public Shared Sub AliBlkPlc()
        If SysLicValidate(16) Then Application.ShowModalDialog(New AliBlkPlace())
    End Sub

    <CommandMethod("AliCnvEnt")>
    Public Shared Sub AliCntEnt()
        If SysLicValidate(16) Then AliCmdUtils.ConvertEnts()
    End Sub

    <CommandMethod("AliDetRep")>
    Public Shared Sub AliDetRep()
        If SysLicValidate(16) Then Application.ShowModalDialog(New AliDetReport())
    End Sub

    <CommandMethod("AliLabMov")>
    Public Shared Sub AliLabMov()
        If SysLicValidate(16) Then AliCmdUtils.LabelMove()
    End Sub

    <CommandMethod("AliLabEdg")>
    Public Shared Sub AliLabEdg()
        If SysLicValidate(16) Then Application.ShowModalDialog(New AliLabEdges())
    End Sub

    <CommandMethod("AliLabOfs")>
    Public Shared Sub AliLabOfs()
        If SysLicValidate(16) Then AliCmdUtils.LabelStaOfs()
    End Sub

    <CommandMethod("AliMakPol")>
    Public Shared Sub AliMakPol()
        If SysLicValidate(16) Then AliCmdUtils.CreatePolys()
    End Sub

    <CommandMethod("AliPntAdd")>
    Public Shared Sub AliPntAdd()
        If SysLicValidate(16) Then Application.ShowModalDialog(New AliPntAdd())
    End Sub

    <CommandMethod("AliPntImp")>
    Public Shared Sub AliPntImp()
        If SysLicValidate(16) Then Application.ShowModalDialog(New AliPntImport())
    End Sub

    <CommandMethod("AliPntInv")>
    Public Shared Sub AliPntInv()
        If SysLicValidate(16) Then AliCmdUtils.PointInverse()
    End Sub

    <CommandMethod("AliPntRot")>
    Public Shared Sub AliPntRot()
        If SysLicValidate(16) Then AliCmdUtils.RotatePts()
    End Sub

    <CommandMethod("AliSetPrp")>
    Public Shared Sub AliSetPrp()
        ' This is the one Alignment command checked with 0 instead of 16.
        If SysLicValidate(0) Then Application.ShowModalDialog(New AliProperties())
    End Sub

    <CommandMethod("AliSmpFig")>
    Public Shared Sub AliSmpFig()
        If SysLicValidate(16) Then Application.ShowModalDialog(New AliSample())
    End Sub

    <CommandMethod("AliSnpPts")>
    Public Shared Sub AliSnpPts()
        If SysLicValidate(16) Then AliCmdUtils.SnapPoints()
    End Sub

    <CommandMethod("AliZomSta")>
    Public Shared Sub AliZomSta()
        If SysLicValidate(16) Then AliCmdUtils.ZoomSta()
    End Sub

    ''' <summary>
    ''' SO2 and SO3 carry the Session and Transparent flags, so they can be started while another
    ''' command is waiting for input. They differ only in the integer passed to StaOffTrans.
    ''' </summary>
    <CommandMethod("SO2", CommandFlags.Session Or CommandFlags.Transparent)>
    Public Shared Sub StaOfs2D()
        If SysLicValidate(16) Then AliCmdUtils.StaOffTrans(2)
    End Sub

    <CommandMethod("SO3", CommandFlags.Session Or CommandFlags.Transparent)>
    Public Shared Sub StaOfs3D()
        If SysLicValidate(16) Then AliCmdUtils.StaOffTrans(3)
    End Sub

    <CommandMethod("AliGenCmd")>
    Public Shared Sub AliGenCmd()
        If SysLicValidate(16) Then AliCmdUtils.GenCommand()
    End Sub

    <CommandMethod("AliJoiMul")>
    Public Shared Sub AliJoiMul()
        If SysLicValidate(16) Then AliCmdUtils.JoinMulti()
    End Sub

    <CommandMethod("AliPntUdp")>
    Public Shared Sub AliPntUdp()
        If SysLicValidate(16) Then AliCmdUtils.PointStaOfs()
    End Sub

#End Region

#Region "Drawing Module"

    ''' <summary>
    ''' Drawing-module commands check with 1, except the EntDat commands, which pass 0. EntDatDrw
    ''' and EntDatFlt are the exceptions there and pass 1.
    ''' </summary>
    <CommandMethod("DrwBufZon")>
    Public Shared Sub DrwBufZon()
        If SysLicValidate(1) Then DrwCmdUtils.BufferZone()
    End Sub

    <CommandMethod("DrwFitLin")>
    Public Shared Sub DrwFitLin()
        If SysLicValidate(1) Then DrwCmdUtils.BestFitLine()
    End Sub

    <CommandMethod("DrwMapGrd")>
    Public Shared Sub DrwMapGrd()
        If SysLicValidate(1) Then Application.ShowModalDialog(New DrwMapGrid())
    End Sub

    <CommandMethod("DrwPlnMid")>
    Public Shared Sub DrwPlnMid()
        If SysLicValidate(1) Then DrwCmdUtils.PolylineMidway()
    End Sub

    <CommandMethod("DrwPrkGeo")>
    Public Shared Sub DrwPrkGeo()
        If SysLicValidate(1) Then DrwParkMod.Parking()
    End Sub

    <CommandMethod("DrwSlpLin")>
    Public Shared Sub DrwSlpLin()
        If SysLicValidate(1) Then Application.ShowModalDialog(New DrwSlopeLines())
    End Sub

    <CommandMethod("DrwThiPol")>
    Public Shared Sub DrwThiPol()
        If SysLicValidate(1) Then DrwCmdUtils.ThiessenPolygons()
    End Sub

    <CommandMethod("DrwTxtAlo")>
    Public Shared Sub DrwTxtAlo()
        If SysLicValidate(1) Then DrwTxtAlong.ObjectText()
    End Sub

    <CommandMethod("EntDatBrk")>
    Public Shared Sub EntDatBrk()
        If SysLicValidate(0) Then EntDataCmds.Break()
    End Sub

    <CommandMethod("EntDatCon")>
    Public Shared Sub EntDatCon()
        If SysLicValidate(0) Then Application.ShowModalDialog(New EntDataCont())
    End Sub

    <CommandMethod("EntDatCpy")>
    Public Shared Sub EntDatCpy()
        If SysLicValidate(0) Then EntDataCmds.Copy()
    End Sub

    <CommandMethod("EntDatCnv")>
    Public Shared Sub EntDatCnv()
        If SysLicValidate(0) Then EntDataCmds.Convert()
    End Sub

    <CommandMethod("EntDatDel")>
    Public Shared Sub EntDatDel()
        If SysLicValidate(0) Then EntDataCmds.Delete()
    End Sub

    <CommandMethod("EntDatDrw")>
    Public Shared Sub EntDatDrw()
        If SysLicValidate(1) Then Application.ShowModalDialog(New EntDataDraw())
    End Sub

    <CommandMethod("EntDatElv")>
    Public Shared Sub EntDatElv()
        If SysLicValidate(0) Then EntDataCmds.Elevate()
    End Sub

    <CommandMethod("EntDatExp")>
    Public Shared Sub EntDatExp()
        If SysLicValidate(0) Then EntDataCmds.Explode()
    End Sub

    <CommandMethod("EntDatFlt")>
    Public Shared Sub EntDatFlt()
        ' Unlike the other palettes, this one sets a full Style and adds its control after being
        ' made visible.
        If SysLicValidate(1) Then
            ' Built only once per session. Each run makes it visible again, also after the user
            ' has closed it.
            If FltEdt Is Nothing Then
                ' The GUID identifies the palette set, so AutoCAD can restore its size and docking
                ' between sessions.
                FltEdt = New PaletteSet("EntDatFlt", "EntDatFlt", New Guid("196CBE4C-D1AE-4042-924A-693AC7542B5C"))
                FltEdt.Style = PaletteSetStyles.ShowAutoHideButton Or PaletteSetStyles.ShowCloseButton Or PaletteSetStyles.ShowPropertiesMenu Or PaletteSetStyles.Snappable
                FltEdt.MinimumSize = New Size(175, 75)
                FltEdt.Visible = True
                Dim FltMem = New EntDataFloat()
                FltEdt.Add("EntDatFlt", FltMem)
                ' Fill docking makes the control follow the palette as the palette is resized.
                FltMem.Dock = DockStyle.Fill
                ' KeepFocus lets the palette keep keyboard focus instead of handing it back to the
                ' drawing.
                FltEdt.KeepFocus = True
            End If
            FltEdt.Visible = True
        End If
    End Sub

    <CommandMethod("EntDatFnd")>
    Public Shared Sub EntDatFnd()
        If SysLicValidate(0) Then EntDataCmds.FindValue()
    End Sub

    <CommandMethod("EntDatMan")>
    Public Shared Sub EntDatMan()
        If SysLicValidate(0) Then Application.ShowModalDialog(New EntDataGrid())
    End Sub

    <CommandMethod("EntDatLab")>
    Public Shared Sub EntDatLab()
        If SysLicValidate(0) Then Application.ShowModalDialog(New EntDataLabel())
    End Sub

    <CommandMethod("EntDatLit")>
    Public Shared Sub EntDatLit()
        If SysLicValidate(0) Then EntDataCmds.Highlight()
    End Sub

    <CommandMethod("EntDatPrp")>
    Public Shared Sub EntDatPrp()
        If SysLicValidate(0) Then Application.ShowModalDialog(New EntDataProp())
    End Sub

#End Region

#Region "Features Module"

    ''' <summary>
    ''' Features-module commands check with 1, except FeaEdtCmd, FigDrwMir and FigSitCmd, which pass
    ''' 0, and FigAcqPrp, which passes 2.
    ''' </summary>
    <CommandMethod("FeaEdtCmd")>
    Public Shared Sub FeaEdtCmd()
        If SysLicValidate(0) Then FeaCmdUtils.EditCommands()
    End Sub

    ''' <summary>
    ''' FFV is transparent and session-level, so it can run while another command is waiting for
    ''' input.
    ''' </summary>
    <CommandMethod("FFV", CommandFlags.Session Or CommandFlags.Transparent)>
    Public Shared Sub FigFolVtx()
        If SysLicValidate(1) Then FigCmdUtils.Follow()
    End Sub

    <CommandMethod("FigAcqPrp")>
    Public Shared Sub FigAcqPrp()
        If SysLicValidate(2) Then Application.ShowModalDialog(New FigAcquireProps())
    End Sub

    <CommandMethod("FigAreSld")>
    Public Shared Sub FigAreSld()
        If SysLicValidate(1) Then FigCmdUtils.AreaSlide()
    End Sub

    <CommandMethod("FigAutCon")>
    Public Shared Sub FigAutCon()
        If SysLicValidate(1) Then FigCmdUtils.Connect()
    End Sub

    <CommandMethod("FigBrkOpt")>
    Public Shared Sub FigBrkOpt()
        If SysLicValidate(1) Then FigCmdUtils.Break()
    End Sub

    <CommandMethod("FigClsOpt")>
    Public Shared Sub FigClsOpt()
        If SysLicValidate(1) Then FigCmdUtils.Close()
    End Sub

    <CommandMethod("FigChgOrg")>
    Public Shared Sub FigChgOrg()
        If SysLicValidate(1) Then FigCmdUtils.Origin()
    End Sub

    <CommandMethod("FigCnvTyp")>
    Public Shared Sub FigCnvTyp()
        If SysLicValidate(1) Then FigCmdUtils.Convert()
    End Sub

    <CommandMethod("FigConCnt")>
    Public Shared Sub FigConCnt()
        If SysLicValidate(1) Then Application.ShowModalDialog(New FigContentCount())
    End Sub

    <CommandMethod("FigDelLbl")>
    Public Shared Sub FigDelLbl()
        If SysLicValidate(1) Then FigCmdUtils.DeleteLabels()
    End Sub

    <CommandMethod("FigDatOut")>
    Public Shared Sub FigDatOut()
        If SysLicValidate(1) Then FigCmdUtils.Output()
    End Sub

    <CommandMethod("FigDetRep")>
    Public Shared Sub FigDetRep()
        If SysLicValidate(1) Then Application.ShowModalDialog(New FigDetReport())
    End Sub

    <CommandMethod("FigDifCmd")>
    Public Shared Sub FigDifCmd()
        If SysLicValidate(1) Then FigCmdUtils.Difference()
    End Sub

    <CommandMethod("FigDrwMir")>
    Public Shared Sub FigDrwMir()
        If SysLicValidate(0) Then FigCmdUtils.Mirror()
    End Sub

    <CommandMethod("FigDrwDay")>
    Public Shared Sub FigDrwDay()
        If SysLicValidate(1) Then FigCmdUtils.Daylight()
    End Sub

    <CommandMethod("FigDrwOfs")>
    Public Shared Sub FigDrwOfs()
        If SysLicValidate(1) Then FigCmdUtils.Offsets()
    End Sub

    <CommandMethod("FigDrwTrv")>
    Public Shared Sub FigDrwTrv()
        If SysLicValidate(1) Then FigCmdUtils.Traverse()
    End Sub

    <CommandMethod("FigElvOpt")>
    Public Shared Sub FigElvOpt()
        If SysLicValidate(1) Then FigCmdUtils.Elevations()
    End Sub

    <CommandMethod("FigExtInf")>
    Public Shared Sub FigExtInf()
        If SysLicValidate(1) Then FigCmdUtils.Statistics()
    End Sub

    <CommandMethod("FigGeoAud")>
    Public Shared Sub FigGeoAud()
        If SysLicValidate(1) Then FigCmdUtils.Audit()
    End Sub

    <CommandMethod("FigGrdElv")>
    Public Shared Sub FigGrdElv()
        If SysLicValidate(1) Then FigCmdUtils.Grade()
    End Sub

    <CommandMethod("FigLabInf")>
    Public Shared Sub FigLabInf()
        If SysLicValidate(1) Then FigCmdUtils.Overrules()
    End Sub

    <CommandMethod("FigLnkOfs")>
    Public Shared Sub FigLnkOfs()
        If SysLicValidate(1) Then Application.ShowModalDialog(New FigLinkOffsets())
    End Sub

    <CommandMethod("FigMrkOpt")>
    Public Shared Sub FigMrkOpt()
        If SysLicValidate(1) Then FigCmdUtils.Mark()
    End Sub

    <CommandMethod("FigPntRep")>
    Public Shared Sub FigPntRep()
        If SysLicValidate(1) Then FigCmdUtils.PointReport()
    End Sub

    <CommandMethod("FigPrjSur")>
    Public Shared Sub FigPrjSur()
        If SysLicValidate(1) Then FigCmdUtils.Project()
    End Sub

    <CommandMethod("FigRemArc")>
    Public Shared Sub FigRemArc()
        If SysLicValidate(1) Then FigCmdUtils.RemoveArcs()
    End Sub

    <CommandMethod("FigResArc")>
    Public Shared Sub FigResArc()
        If SysLicValidate(1) Then FigCmdUtils.RestoreArcs()
    End Sub

    <CommandMethod("FigSelCmd")>
    Public Shared Sub FigSelCmd()
        If SysLicValidate(1) Then FigCmdUtils.SelectBy()
    End Sub

    <CommandMethod("FigSegAdj")>
    Public Shared Sub FigSegAdj()
        If SysLicValidate(1) Then FigCmdUtils.Segment()
    End Sub

    <CommandMethod("FigSegRev")>
    Public Shared Sub FigSegRev()
        If SysLicValidate(1) Then FigCmdUtils.Reverse()
    End Sub

    <CommandMethod("FigSegStr")>
    Public Shared Sub FigSegStr()
        If SysLicValidate(1) Then FigCmdUtils.Straighten()
    End Sub

    <CommandMethod("FigSclOpt")>
    Public Shared Sub FigSclOpt()
        If SysLicValidate(1) Then FigCmdUtils.Scale()
    End Sub

    <CommandMethod("FigSetClk")>
    Public Shared Sub FigSetClk()
        If SysLicValidate(1) Then FigCmdUtils.SetClkWise()
    End Sub

    <CommandMethod("FigSitCmd")>
    Public Shared Sub FigSitCmd()
        If SysLicValidate(0) Then FigCmdUtils.Site()
    End Sub

    <CommandMethod("FigSnpPts")>
    Public Shared Sub FigSnpPts()
        If SysLicValidate(1) Then FigCmdUtils.Snap()
    End Sub

    <CommandMethod("FigSubDiv")>
    Public Shared Sub FigSubDiv()
        If SysLicValidate(1) Then Application.ShowModalDialog(New FigSubdivide())
    End Sub

    <CommandMethod("FigSumRep")>
    Public Shared Sub FigSumRep()
        If SysLicValidate(1) Then Application.ShowModalDialog(New FigSumReport())
    End Sub

    <CommandMethod("FigVtxCom")>
    Public Shared Sub FigVtxCom()
        If SysLicValidate(1) Then FigCmdUtils.Commit()
    End Sub

    <CommandMethod("FigVtxDel")>
    Public Shared Sub FigVtxDel()
        If SysLicValidate(1) Then FigCmdUtils.Delete()
    End Sub

    <CommandMethod("FigVtxDen")>
    Public Shared Sub FigVtxDen()
        If SysLicValidate(1) Then FigCmdUtils.Densify()
    End Sub

    <CommandMethod("FigVtxEdt")>
    Public Shared Sub FigVtxEdt()
        If SysLicValidate(1) Then FigCmdUtils.VertexEdit()
    End Sub

    <CommandMethod("FigVtxFil")>
    Public Shared Sub FigVtxFil()
        If SysLicValidate(1) Then FigCmdUtils.Fillet()
    End Sub

    <CommandMethod("FigVtxIns")>
    Public Shared Sub FigVtxIns()
        If SysLicValidate(1) Then FigCmdUtils.Insert()
    End Sub

    <CommandMethod("FigVtxLin")>
    Public Shared Sub FigVtxLin()
        If SysLicValidate(1) Then FigCmdUtils.Linear()
    End Sub

    <CommandMethod("FigVtxTag")>
    Public Shared Sub FigVtxTag()
        If SysLicValidate(1) Then FigCmdUtils.TagEdit()
    End Sub

    <CommandMethod("FigVtxWed")>
    Public Shared Sub FigVtxWed()
        If SysLicValidate(1) Then FigCmdUtils.Weed()
    End Sub

#End Region

#Region "Geotech Module"

    ''' <summary>
    ''' Every Geotech command checks with 64.
    ''' </summary>
    <CommandMethod("GeoBorCol")>
    Public Shared Sub GeoBorCol()
        If SysLicValidate(64) Then Application.ShowModalDialog(New GeoBoreColumns())
    End Sub

    <CommandMethod("GeoBorCyl")>
    Public Shared Sub GeoBorCyl()
        If SysLicValidate(64) Then Application.ShowModalDialog(New GeoBoreCylinders())
    End Sub

    <CommandMethod("GeoBorEdt")>
    Public Shared Sub GeoBorEdt()
        If SysLicValidate(64) Then Application.ShowModalDialog(New GeoBoreEditor())
    End Sub

    <CommandMethod("GeoBorExp")>
    Public Shared Sub GeoBorExp()
        If SysLicValidate(64) Then Application.ShowModalDialog(New GeoBoreExport())
    End Sub

    <CommandMethod("GeoBorImp")>
    Public Shared Sub GeoBorImp()
        If SysLicValidate(64) Then Application.ShowModalDialog(New GeoBoreImport())
    End Sub

    <CommandMethod("GeoBorPts")>
    Public Shared Sub GeoBorPts()
        If SysLicValidate(64) Then Application.ShowModalDialog(New GeoBorePoints())
    End Sub

    <CommandMethod("GeoBorZom")>
    Public Shared Sub GeoBorZom()
        ' This is the only Geotech dialog shown modeless. The call returns at once, and the dialog
        ' stays open while the drawing is in use.
        If SysLicValidate(64) Then Application.ShowModelessDialog(New GeoBoreZoom())
    End Sub

    <CommandMethod("GeoStrEdt")>
    Public Shared Sub GeoStrEdt()
        If SysLicValidate(64) Then Application.ShowModalDialog(New GeoStrataEditor())
    End Sub

#End Region

#Region "Imagery Module"

    ''' <summary>
    ''' Imagery commands check with 1. GeoInsert, GpsUpdate, symbol placement, TMS tiles and WMS
    ''' also need SystemAssigned.
    ''' </summary>
    <CommandMethod("ImgChgRes")>
    Public Shared Sub ImgChgRes()
        If SysLicValidate(1) Then ImgCmdUtils.Resolution()
    End Sub

    <CommandMethod("ImgGeoIns")>
    Public Shared Sub ImgGeoIns()
        ' In a single-line If, Else binds to the nearest If. The "not assigned" message therefore
        ' appears only when the license check passes and no drawing system is set.
        If SysLicValidate(1) Then If SystemAssigned() Then ImgCmdUtils.GeoInsert() Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("ImgGpsUpd")>
    Public Shared Sub ImgGpsUpd()
        If SysLicValidate(1) Then If SystemAssigned() Then ImgCmdUtils.GpsUpdate() Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("ImgLnkIns")>
    Public Shared Sub ImgLnkIns()
        If SysLicValidate(1) Then
            ' Built once per session. This palette sets no Style, so the PaletteSet defaults
            ' apply.
            If LnkIns Is Nothing Then
                LnkIns = New PaletteSet("ImgLnkIns", New Guid("DC9210A5-BF76-4053-9A8D-D5D906111573"))
                Dim InsLnk = New ImgLinkInspect()
                LnkIns.Add("ImgLnkIns", InsLnk) : LnkIns.MinimumSize = New Size(100, 100)
            End If
            LnkIns.Visible = True
        End If
    End Sub

    <CommandMethod("ImgPltRas")>
    Public Shared Sub ImgPltRas()
        If SysLicValidate(1) Then Application.ShowModalDialog(New ImgPltRasters())
    End Sub

    <CommandMethod("ImgSymPlc")>
    Public Shared Sub ImgSymPlc()
        If SysLicValidate(1) Then If SystemAssigned() Then Application.ShowModalDialog(New ImgSymbols()) Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("ImgThmRev")>
    Public Shared Sub ImgThmRev()
        If SysLicValidate(1) Then
            ' Same build-once pattern as the link inspector, with its own GUID and minimum size.
            If ThuRev Is Nothing Then
                ThuRev = New PaletteSet("ImgThmRev", New Guid("FF118473-BAC8-425C-ADCC-B3FE4E71319E"))
                Dim ThmRev = New ImgThumbReview()
                ThuRev.Add("ImgThmRev", ThmRev) : ThuRev.MinimumSize = New Size(120, 100)
            End If
            ThuRev.Visible = True
        End If
    End Sub

    <CommandMethod("ImgTmsTil")>
    Public Shared Sub ImgTmsTil()
        If SysLicValidate(1) Then If SystemAssigned() Then Application.ShowModalDialog(New ImgTmsTiles()) Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("ImgWldCmd")>
    Public Shared Sub ImgWldCmd()
        If SysLicValidate(1) Then ImgCmdUtils.WorldCommand()
    End Sub

    <CommandMethod("ImgWmsGet")>
    Public Shared Sub ImgWmsGet()
        If SysLicValidate(1) Then If SystemAssigned() Then Application.ShowModalDialog(New ImgWmsBuild()) Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

#End Region

#Region "LabTag Module"

    ''' <summary>
    ''' The only LabTag command. It checks with 0.
    ''' </summary>
    <CommandMethod("LabTagCon")>
    Public Shared Sub LabTagCon()
        If SysLicValidate(0) Then CivCmdUtils.TagControl()
    End Sub
#End Region

#Region "Parcels Module"

    ''' <summary>
    ''' Every Parcels command checks with 2.
    ''' </summary>
    <CommandMethod("ParBrkAll")>
    Public Shared Sub ParBrkAll()
        If SysLicValidate(2) Then ParCmdUtils.BreakAll()
    End Sub

    <CommandMethod("ParCnvObj")>
    Public Shared Sub ParCnvObj()
        If SysLicValidate(2) Then ParCmdUtils.Convert()
    End Sub

    <CommandMethod("ParDedInp")>
    Public Shared Sub ParDedInp()
        If SysLicValidate(2) Then ParCmdUtils.DeedEntry()
    End Sub

    <CommandMethod("ParDetRep")>
    Public Shared Sub ParDetRep()
        If SysLicValidate(2) Then

            ' Parcels.List is read inside a short transaction that commits before the dialog
            ' opens. The dialog therefore does not start inside this transaction.
            Dim ParCnt As Boolean = False
            Using ParTrn = ActDbs.TransactionManager.StartTransaction()
                ParCnt = Parcels.List.Count > 0
                ParTrn.Commit()
            End Using
            ' The report opens only if at least one parcel exists. Otherwise a message box says
            ' so.
            If ParCnt Then Application.ShowModalDialog(New ParDetReport()) Else MsgBox("No Parcels Defined", MsgBoxStyle.Exclamation, "C3DTools")
        End If
    End Sub

    <CommandMethod("ParDrwPol")>
    Public Shared Sub ParDrwPol()
        If SysLicValidate(2) Then ParCmdUtils.DrawPolylines()
    End Sub

    <CommandMethod("ParDrwSet")>
    Public Shared Sub ParDrwSet()
        If SysLicValidate(2) Then ParCmdUtils.SetbackOffsets()
    End Sub

    <CommandMethod("ParManDia")>
    Public Shared Sub ParManDia()
        If SysLicValidate(2) Then Application.ShowModalDialog(New ParManager())
    End Sub

    <CommandMethod("ParRedTxt")>
    Public Shared Sub ParRedTxt()
        If SysLicValidate(2) Then Application.ShowModalDialog(New ParLegReader())
    End Sub

    <CommandMethod("ParShpRed")>
    Public Shared Sub ParShpRed()
        If SysLicValidate(2) Then Application.ShowModalDialog(New ParShapeRead())
    End Sub

    <CommandMethod("ParShpWrt")>
    Public Shared Sub ParShpWrt()
        If SysLicValidate(2) Then Application.ShowModalDialog(New ParShapeWrite())
    End Sub

    <CommandMethod("ParSumRep")>
    Public Shared Sub ParSumRep()
        If SysLicValidate(2) Then
            ' Same parcel-count test as the detail report, here guarding the summary report.
            Dim ParCnt As Boolean = False
            Using ParTrn = ActDbs.TransactionManager.StartTransaction()
                ParCnt = Parcels.List.Count > 0
                ParTrn.Commit()
            End Using
            If ParCnt Then Application.ShowModalDialog(New ParSumReport()) Else MsgBox("No Parcels Defined", MsgBoxStyle.Exclamation, "C3DTools")
        End If
    End Sub

    <CommandMethod("ParWrtDes")>
    Public Shared Sub ParWrtDes()
        If SysLicValidate(2) Then Application.ShowModalDialog(New ParLegWriter())
    End Sub

    <CommandMethod("ParDelMul")>
    Public Shared Sub ParDelMul()
        If SysLicValidate(2) Then ParCmdUtils.DeleteMulti()
    End Sub

    <CommandMethod("ParLabMul")>
    Public Shared Sub ParLabMul()
        If SysLicValidate(2) Then ParCmdUtils.LabelMulti()
    End Sub

    <CommandMethod("ParObjDat")>
    Public Shared Sub ParObjDat()
        If SysLicValidate(2) Then Application.ShowModalDialog(New ParObjData())
    End Sub

    <CommandMethod("ParRenMul")>
    Public Shared Sub ParRenMul()
        If SysLicValidate(2) Then ParCmdUtils.RenameMulti()
    End Sub

    <CommandMethod("ParTagOpt")>
    Public Shared Sub ParTagOpt()
        If SysLicValidate(2) Then ParCmdUtils.TagOptions()
    End Sub

    <CommandMethod("ParSelMul")>
    Public Shared Sub ParSelMul()
        If SysLicValidate(2) Then ParCmdUtils.SelectMulti()
    End Sub

    <CommandMethod("ParSitRep")>
    Public Shared Sub ParSitRep()
        If SysLicValidate(2) Then ParCmdUtils.SiteReport()
    End Sub

#End Region

#Region "Pipes Module"

    ''' <summary>
    ''' Every Pipes command checks with 0.
    ''' </summary>
    <CommandMethod("PipConFea")>
    Public Shared Sub PipConFea()
        If SysLicValidate(0) Then PipCmdUtils.Connect()
    End Sub

    <CommandMethod("PipNetCnv")>
    Public Shared Sub PipNetCnv()
        If SysLicValidate(0) Then Application.ShowModalDialog(New NetConvGeom())
    End Sub

    <CommandMethod("PipNetImp")>
    Public Shared Sub PipNetImp()
        If SysLicValidate(0) Then NetCmdUtils.Import()
    End Sub

    <CommandMethod("PipQuiEdt")>
    Public Shared Sub PipQuiEdt()
        If SysLicValidate(0) Then PipCmdUtils.QuickEdit()
    End Sub

    <CommandMethod("PipSegPrp")>
    Public Shared Sub PipSegPrp()
        If SysLicValidate(0) Then PipCmdUtils.SegmentProps()
    End Sub

    <CommandMethod("PipSetRef")>
    Public Shared Sub PipSetRef()
        If SysLicValidate(0) Then Application.ShowModalDialog(New PipSetReference())
    End Sub

    <CommandMethod("PipStrRen")>
    Public Shared Sub PipStrRen()
        If SysLicValidate(0) Then StrCmdUtils.Rename()
    End Sub

#End Region

#Region "PointCluster Module"

    ''' <summary>
    ''' Transparent toggle for hover handling. Each run clears AppLstOid and flips AppHovPnt, and
    ''' turns the editor's forced pick on or off to match. Forced pick makes the editor work out the
    ''' entities under the cursor even when no selection is active. Running it twice restores the
    ''' first state.
    ''' </summary>
    <CommandMethod("HPP", CommandFlags.Session Or CommandFlags.Transparent)>
    Public Shared Sub PointPump()
        If SysLicValidate(4) Then
            AppLstOid = Nothing
            If Not AppHovPnt Then
                ActEdt.TurnForcedPickOn()
                AppHovPnt = True
            Else
                ActEdt.TurnForcedPickOff()
                AppHovPnt = False
            End If
            ' IIf picks the text from the new AppHovPnt value, so the echo reports the state that
            ' has just been set.
            EchoString(ActEdt, vbCr & "DS> Hover Point Pump ... " & IIf(AppHovPnt, "Enabled.", "Disabled"), True)
        End If
    End Sub

    ''' <summary>
    ''' PointCluster commands check with 4, except PntLeaCmd, PntNamNum and PntDwgImp, which pass 0.
    ''' </summary>
    <CommandMethod("PntLeaCmd")>
    Public Shared Sub PntLeaCmd()
        If SysLicValidate(0) Then PntCmdUtils.Leaders()
    End Sub

    <CommandMethod("PntNamNum")>
    Public Shared Sub PntNamNum()
        If SysLicValidate(0) Then PntCmdUtils.NameNumber()
    End Sub

    <CommandMethod("PntDwgImp")>
    Public Shared Sub PntDwgImp()
        If SysLicValidate(0) Then Application.ShowModalDialog(New PntDwgImport())
    End Sub

    <CommandMethod("PntAddCen")>
    Public Shared Sub PntAddCen()
        If SysLicValidate(4) Then PntCmdUtils.Centroids()
    End Sub

    <CommandMethod("PntAddDif")>
    Public Shared Sub PntAddDif()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntAddDiff())
    End Sub

    <CommandMethod("PntAddGrd")>
    Public Shared Sub PntAddGrd()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntAddGrid())
    End Sub

    <CommandMethod("PntAddInt")>
    Public Shared Sub PntAddInt()
        If SysLicValidate(4) Then PntCmdUtils.Interp()
    End Sub

    <CommandMethod("PntAddLin")>
    Public Shared Sub PntAddLin()
        If SysLicValidate(4) Then PntCmdUtils.OnLine()
    End Sub

    <CommandMethod("PntAddOfs")>
    Public Shared Sub PntAddOfs()
        If SysLicValidate(4) Then PntCmdUtils.Offset()
    End Sub

    <CommandMethod("PntAddObj")>
    Public Shared Sub PntAddObj()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntAddObjects())
    End Sub

    <CommandMethod("PntAddRad")>
    Public Shared Sub PntAddRad()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntAddRadial())
    End Sub

    <CommandMethod("PntAddSlp")>
    Public Shared Sub PntAddSlp()
        If SysLicValidate(4) Then PntCmdUtils.OnSlope()
    End Sub

    <CommandMethod("PntAddSng")>
    Public Shared Sub PntAddSng()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntAddDialog())
    End Sub

    <CommandMethod("PntAddTrv")>
    Public Shared Sub PntAddTrv()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntAddTraverse())
    End Sub

    <CommandMethod("PntCogBlk")>
    Public Shared Sub PntCogBlk()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntCogoBlock())
    End Sub

    <CommandMethod("PntCnvBlk")>
    Public Shared Sub PntCnvBlk()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntConvBlock())
    End Sub

    <CommandMethod("PntCnvExp")>
    Public Shared Sub PntCnvExp()
        If SysLicValidate(4) Then PntCmdUtils.ConvertExplode()
    End Sub

    <CommandMethod("PntCnvLea")>
    Public Shared Sub PntCnvLea()
        If SysLicValidate(4) Then PntCmdUtils.ConvertLeaders()
    End Sub

    <CommandMethod("PntCnvNod")>
    Public Shared Sub PntCnvNod()
        If SysLicValidate(4) Then PntCmdUtils.ConvertNodes()
    End Sub

    <CommandMethod("PntCnvTxt")>
    Public Shared Sub PntCnvTxt()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntConvText())
    End Sub

    <CommandMethod("PntDrwLin")>
    Public Shared Sub PntDrwLin()
        If SysLicValidate(4) Then PntCmdUtils.DrawLinear()
    End Sub

    <CommandMethod("PntDrwAut")>
    Public Shared Sub PntDrwAut()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntAutoDraw())
    End Sub

    <CommandMethod("PntEdtAvg")>
    Public Shared Sub PntEdtAvg()
        If SysLicValidate(4) Then PntCmdUtils.Average()
    End Sub

    <CommandMethod("PntEdtClu")>
    Public Shared Sub PntEdtClu()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntEditClusters())
    End Sub

    <CommandMethod("PntEdtDup")>
    Public Shared Sub PntEdtDup()
        If SysLicValidate(4) Then PntCmdUtils.Duplicates()
    End Sub

    <CommandMethod("PntEdtElv")>
    Public Shared Sub PntEdtElv()
        If SysLicValidate(4) Then PntCmdUtils.Elevation()
    End Sub

    <CommandMethod("PntEdtRen")>
    Public Shared Sub PntEdtRen()
        If SysLicValidate(4) Then PntCmdUtils.Renumber()
    End Sub

    <CommandMethod("PntEdtRot")>
    Public Shared Sub PntEdtRot()
        If SysLicValidate(4) Then PntCmdUtils.Rotate()
    End Sub

    <CommandMethod("PntEdtScl")>
    Public Shared Sub PntEdtScl()
        If SysLicValidate(4) Then PntCmdUtils.Scale()
    End Sub

    <CommandMethod("PntEdtSnp")>
    Public Shared Sub PntEdtSnp()
        If SysLicValidate(4) Then PntCmdUtils.Snap()
    End Sub

    <CommandMethod("PntEdtSpr")>
    Public Shared Sub PntEdtSpr()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntEditSpread())
    End Sub

    <CommandMethod("PntEdtTrn")>
    Public Shared Sub PntEdtTrn()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntEditTransform())
    End Sub

    <CommandMethod("PntFilCmb")>
    Public Shared Sub PntFilCmb()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntFileCombine())
    End Sub

    <CommandMethod("PntFilCmp")>
    Public Shared Sub PntFilCmp()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntFileCompare())
    End Sub

    <CommandMethod("PntFilCnv")>
    Public Shared Sub PntFilCnv()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntFileConvert())
    End Sub

    <CommandMethod("PntFilExp")>
    Public Shared Sub PntFilExp()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntFileExport())
    End Sub

    <CommandMethod("PntFilHar")>
    Public Shared Sub PntFilHar()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntFileHarvest())
    End Sub

    <CommandMethod("PntFilImp")>
    Public Shared Sub PntFilImp()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntFileImport())
    End Sub

    <CommandMethod("PntFilTxt")>
    Public Shared Sub PntFilTxt()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntFileText())
    End Sub

    <CommandMethod("PntFilVue")>
    Public Shared Sub PntFilVue()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntFileView())
    End Sub

    <CommandMethod("PntGrpCmd")>
    Public Shared Sub PntGrpCmd()
        If SysLicValidate(4) Then PntCmdUtils.GroupCommands()
    End Sub

    <CommandMethod("PntGrpMgr")>
    Public Shared Sub PntGrpMgr()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntGroupMgr())
    End Sub

    <CommandMethod("PntInqCmp")>
    Public Shared Sub PntInqCmp()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntInqCompare())
    End Sub

    <CommandMethod("PntInqHyp")>
    Public Shared Sub PntInqHyp()
        If SysLicValidate(4) Then PntCmdUtils.HyperLink()
    End Sub

    <CommandMethod("PntInqInv")>
    Public Shared Sub PntInqInv()
        If SysLicValidate(4) Then PntCmdUtils.Inverse()
    End Sub

    <CommandMethod("PntInqLst")>
    Public Shared Sub PntInqLst()
        If SysLicValidate(4) Then PntCmdUtils.List()
    End Sub

    <CommandMethod("PntInqRep")>
    Public Shared Sub PntInqRep()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntInqReport())
    End Sub

    <CommandMethod("PntInqSel")>
    Public Shared Sub PntInqSel()
        If SysLicValidate(4) Then PntCmdUtils.Selects()
    End Sub

    <CommandMethod("PntInqSta")>
    Public Shared Sub PntInqSta()
        If SysLicValidate(4) Then PntCmdUtils.Status()
    End Sub

    <CommandMethod("PntInqStk")>
    Public Shared Sub PntInqStk()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntInqStakeout())
    End Sub

    <CommandMethod("PntInqZom")>
    Public Shared Sub PntInqZom()
        If SysLicValidate(4) Then PntCmdUtils.ZoomTo()
    End Sub

    <CommandMethod("PntIntBrg")>
    Public Shared Sub PntIntBrg()
        If SysLicValidate(4) Then PntCmdUtils.IsectBrgBrg()
    End Sub

    <CommandMethod("PntIntBrd")>
    Public Shared Sub PntIntBrd()
        If SysLicValidate(4) Then PntCmdUtils.IsectBrgDis()
    End Sub

    <CommandMethod("PntIntDis")>
    Public Shared Sub PntIntDis()
        If SysLicValidate(4) Then PntCmdUtils.IsectDisDis()
    End Sub

    <CommandMethod("PntIntPts")>
    Public Shared Sub PntIntPts()
        If SysLicValidate(4) Then PntCmdUtils.Isect4Points()
    End Sub

    <CommandMethod("PntLabNea")>
    Public Shared Sub PntLabNea()
        If SysLicValidate(4) Then PntCmdUtils.LabelNear()
    End Sub

    <CommandMethod("PntDesKey")>
    Public Shared Sub PntDesKey()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntDescKeys())
    End Sub

    <CommandMethod("PntDrwWrp")>
    Public Shared Sub PntDrwWrp()
        If SysLicValidate(4) Then PntCmdUtils.Shrink()
    End Sub

    <CommandMethod("PntRemSvy")>
    Public Shared Sub PntRemSvy()
        If SysLicValidate(4) Then PntCmdUtils.UnlockSurvey()
    End Sub

    <CommandMethod("PntSetNxt")>
    Public Shared Sub PntSetNxt()
        If SysLicValidate(4) Then PntCmdUtils.SetNext()
    End Sub

    <CommandMethod("PntShpRed")>
    Public Shared Sub PntShpRed()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntShapeRead())
    End Sub

    <CommandMethod("PntShpWrt")>
    Public Shared Sub PntShpWrt()
        If SysLicValidate(4) Then Application.ShowModalDialog(New PntShapeWrite())
    End Sub

#End Region

#Region "Plaice Module"

    ''' <summary>
    ''' Every Plaice command checks with 1.
    ''' </summary>
    <CommandMethod("PlcDelInt")>
    Public Shared Sub PlcDelInt()
        If SysLicValidate(1) Then Application.ShowModalDialog(New PlcIntermediate())
    End Sub

    <CommandMethod("PlcEdtElv")>
    Public Shared Sub PlcEdtElv()
        If SysLicValidate(1) Then Application.ShowModalDialog(New PlcElevEdit())
    End Sub

    <CommandMethod("PlcGrpCmd")>
    Public Shared Sub PlcGrpCmd()
        If SysLicValidate(1) Then PlcCmdUtils.ContourGroup()
    End Sub

    <CommandMethod("PlcLayInd")>
    Public Shared Sub PlcLayInd()
        If SysLicValidate(1) Then Application.ShowModalDialog(New PlcIndexLayer())
    End Sub

    <CommandMethod("PlcLabElv")>
    Public Shared Sub PlcLabElv()
        If SysLicValidate(1) Then Application.ShowModalDialog(New PlcElevLabel())
    End Sub

    <CommandMethod("PlcSetElv")>
    Public Shared Sub PlcSetElv()
        If SysLicValidate(1) Then PlcCmdUtils.SetElevations()
    End Sub

    <CommandMethod("PlcShpRed")>
    Public Shared Sub PlcShpRed()
        If SysLicValidate(1) Then Application.ShowModalDialog(New PlcShapeRead())
    End Sub

    <CommandMethod("PlcVolCal")>
    Public Shared Sub PlcVolCal()
        If SysLicValidate(1) Then Application.ShowModalDialog(New PlcVolumes())
    End Sub

#End Region

#Region "Profiles Module"

    ''' <summary>
    ''' Every Profiles command checks with 32.
    ''' </summary>
    <CommandMethod("ProExpFil")>
    Public Shared Sub ProExpFil()
        If SysLicValidate(32) Then ProCmdUtils.ExportFile()
    End Sub

    <CommandMethod("ProGenCmd")>
    Public Shared Sub ProGenCmd()
        If SysLicValidate(32) Then ProCmdUtils.GenCommands()
    End Sub

    <CommandMethod("ProStaElv")>
    Public Shared Sub ProStaElv()
        If SysLicValidate(32) Then Application.ShowModalDialog(New ProStaElevData())
    End Sub

#End Region

#Region "Projects Module"

    ''' <summary>
    ''' Projects commands check with 1, except PrjDwgHar, which passes 0. Many of them also need
    ''' SystemAssigned and otherwise echo the same "not assigned" message. AC is transparent, so it
    ''' can answer a prompt of another command.
    ''' </summary>
    <CommandMethod("AC", CommandFlags.Session Or CommandFlags.Transparent)>
    Public Shared Sub PrjAltEnt()
        If SysLicValidate(1) Then If SystemAssigned() Then PrjCmdUtils.AltCrdEntry() Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    ''' <summary>
    ''' Transparent command that types the last GPS position into the command line. X, Y and Z use
    ''' the invariant culture, so the decimal separator is always a dot, and a carriage return ends
    ''' the input. (1234.5, 678.25, 10) is sent as "1234.5,678.25,10". Nothing is sent while
    ''' AppLstGps is not valid.
    ''' </summary>
    <CommandMethod("LGP", CommandFlags.Session Or CommandFlags.Transparent)>
    Public Shared Sub PrjGpsPos()
        If SysLicValidate(1) Then
            If AppLstGps.IsValid Then
                Dim AppStr As String = AppLstGps.X.ToString(Globalization.CultureInfo.InvariantCulture) & "," & AppLstGps.Y.ToString(Globalization.CultureInfo.InvariantCulture) & "," & AppLstGps.Z.ToString(Globalization.CultureInfo.InvariantCulture) & vbCr
                SendCommand(ActEdt, AppStr, False, True, True)
            End If
        End If
    End Sub

    <CommandMethod("PrjAltGrd")>
    Public Shared Sub PrjAltGrd()
        If SysLicValidate(1) Then If SystemAssigned() Then Application.ShowModalDialog(New PrjAltGrid()) Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("PrjAltUdp")>
    Public Shared Sub PrjAltUdp()
        If SysLicValidate(1) Then If SystemAssigned() Then PrjCmdUtils.AltPointUdp() Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("PrjAltLbl")>
    Public Shared Sub PrjAltLbl()
        If SysLicValidate(1) Then If SystemAssigned() Then PrjCmdUtils.AltLabels() Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("PrjAltLst")>
    Public Shared Sub PrjAltLst()
        If SysLicValidate(1) Then If SystemAssigned() Then Application.ShowModalDialog(New PrjAltList()) Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("PrjAltSys")>
    Public Shared Sub PrjAltSys()
        If SysLicValidate(1) Then If SystemAssigned() Then Application.ShowModalDialog(New PrjAltSysSet()) Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("PrjBlkPlc")>
    Public Shared Sub PrjBlkPlc()
        If SysLicValidate(1) Then If SystemAssigned() Then Application.ShowModalDialog(New PrjBlkPlace()) Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("PrjCnvLlc")>
    Public Shared Sub PrjCnvLlc()
        If SysLicValidate(1) Then Application.ShowModalDialog(New PrjCnvLatLon())
    End Sub

    <CommandMethod("PrjCrdEnt")>
    Public Shared Sub PrjCrdEnt()
        If SysLicValidate(1) Then Application.ShowModalDialog(New PrjCoordEntry())
    End Sub

    <CommandMethod("PrjCurTrk")>
    Public Shared Sub PrjCurTrk()
        If SysLicValidate(1) Then
            ' Build-once palette held in a public field.
            If CurTrk Is Nothing Then
                CurTrk = New PaletteSet("PrjCurTrk", New Guid("1CE6A13F-A2E3-473F-BEAC-980A4BB56CE6"))
                Dim CurMem = New PrjCursorTrack()
                CurTrk.Add("PrjCurTrk", CurMem) : CurTrk.MinimumSize = New Size(250, 100)
            End If
            CurTrk.Visible = True
        End If
    End Sub

    <CommandMethod("PrjDwgHar")>
    Public Shared Sub PrjDwgHar()
        ' The only Projects command checked with 0.
        If SysLicValidate(0) Then Application.ShowModalDialog(New PrjDwgHarvest())
    End Sub

    <CommandMethod("PrjExtOpt")>
    Public Shared Sub PrjExtOpt()
        If SysLicValidate(1) Then PrjCmdUtils.SetExternalDwgs()
    End Sub

    <CommandMethod("PrjDwgSys")>
    Public Shared Sub PrjDwgSys()
        If SysLicValidate(1) Then Application.ShowModalDialog(New PrjDwgSysSet())
    End Sub

    <CommandMethod("PrjExlPrc")>
    Public Shared Sub PrjExlPrc()
        If SysLicValidate(1) Then If SystemAssigned() Then Application.ShowModalDialog(New PrjExcelParse()) Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("PrjFndSys")>
    Public Shared Sub PrjFndSys()
        If SysLicValidate(1) Then Application.ShowModalDialog(New PrjFindSystem())
    End Sub

    <CommandMethod("PrjGeoCod")>
    Public Shared Sub PrjGeoCod()
        If SysLicValidate(1) Then If SystemAssigned() Then PrjCmdUtils.GeoCoding() Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("PrjGeoInv")>
    Public Shared Sub PrjGeoInv()
        If SysLicValidate(1) Then If SystemAssigned() Then PrjCmdUtils.GeoInverse() Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("PrjGnsQue")>
    Public Shared Sub PrjGnsQue()
        If SysLicValidate(1) Then If SystemAssigned() Then Application.ShowModalDialog(New PrjGnisQuery()) Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("PrjGooMap")>
    Public Shared Sub PrjGooMap()
        If SysLicValidate(1) Then If SystemAssigned() Then PrjCmdUtils.GooMapCmds() Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("PrjMrkCmd")>
    Public Shared Sub PrjMrkCmd()
        If SysLicValidate(1) Then If SystemAssigned() Then PrjCmdUtils.GeoMrkCmds() Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("PrjGpsTrk")>
    Public Shared Sub PrjGpsTrk()
        If SysLicValidate(1) Then
            ' Build-once palette. KeepFocus keeps keyboard focus on the tracker instead of the
            ' drawing.
            If GpsTrk Is Nothing Then
                GpsTrk = New PaletteSet("PrjGpsTrk", New Guid("02C4A2DA-CAF9-4DA2-82FC-CD714B2765A5"))
                Dim GpsMem = New PrjGpsTrack()
                GpsTrk.Add("PrjGpsTrk", GpsMem) : GpsTrk.MinimumSize = New Size(210, 100) : GpsTrk.KeepFocus = True
            End If
            GpsTrk.Visible = True
        End If
    End Sub

    <CommandMethod("PrjGtfExp")>
    Public Shared Sub PrjGtfExp()
        If SysLicValidate(1) Then If SystemAssigned() Then PrjCmdUtils.GtfsExport() Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("PrjGtfImp")>
    Public Shared Sub PrjGtfImp()
        If SysLicValidate(1) Then If SystemAssigned() Then PrjCmdUtils.GtfsImport() Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("PrjObjTrn")>
    Public Shared Sub PrjObjTrn()
        If SysLicValidate(1) Then Application.ShowModalDialog(New PrjObjectTran())
    End Sub

    <CommandMethod("PrjOsmVue")>
    Public Shared Sub PrjOsmVue()
        If SysLicValidate(1) Then If SystemAssigned() Then PrjCmdUtils.OsmSetView() Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("PrjOsmImp")>
    Public Shared Sub PrjOsmImp() 'Project - OpenStreet Map Get Data!
        If SysLicValidate(1) Then If SystemAssigned() Then PrjCmdUtils.OsmGetData() Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("PrjSlpTil")>
    Public Shared Sub PrjSlpTil()
        If SysLicValidate(1) Then If SystemAssigned() Then PrjCmdUtils.SlippyTiles() Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("PrjXmlFil")>
    Public Shared Sub PrjXmlFil()
        If SysLicValidate(1) Then Application.ShowModalDialog(New PrjLandXmlFile())
    End Sub


#End Region

#Region "Section Module"

    ''' <summary>
    ''' Every Section command checks with 32.
    ''' </summary>
    <CommandMethod("SecAutLbl")>
    Public Shared Sub SecAutLbl()
        If SysLicValidate(32) Then Application.ShowModalDialog(New SecAutoLabel())
    End Sub

    <CommandMethod("SecHecExp")>
    Public Shared Sub SecHecExp()
        If SysLicValidate(32) Then SecCmdUtils.HecRasExport()
    End Sub

    <CommandMethod("SecHecImp")>
    Public Shared Sub SecHecImp()
        If SysLicValidate(32) Then SecCmdUtils.HecRasImport()
    End Sub

    <CommandMethod("SecSmpExt")>
    Public Shared Sub SecSmpExt()
        If SysLicValidate(32) Then SecCmdUtils.SampleExtend()
    End Sub

    <CommandMethod("SecSmpExp")>
    Public Shared Sub SecSmpExp()
        If SysLicValidate(32) Then SecCmdUtils.SampleExport()
    End Sub

    <CommandMethod("SecSmpLid")>
    Public Shared Sub SecSmpLid()
        If SysLicValidate(32) Then Application.ShowModalDialog(New SecSampleLidar())
    End Sub

    <CommandMethod("SecSmpRen")>
    Public Shared Sub SecSmpRen()
        If SysLicValidate(32) Then SecCmdUtils.SampleRename()
    End Sub

    <CommandMethod("SecVueSel")>
    Public Shared Sub SecVueSel()
        If SysLicValidate(32) Then
            ' Build-once palette. The control is added under its own key, which differs from the
            ' set name.
            If SelVue Is Nothing Then
                SelVue = New PaletteSet("SecVueSel", New Guid("6B94FC73-5E7F-46B4-9F99-32EFB38F7BD6"))
                Dim SelMem = New SecViewSelect()
                SelVue.Add("SelVueSel", SelMem) : SelVue.MinimumSize = New Size(310, 120)
            End If
            SelVue.Visible = True
        End If
    End Sub

    <CommandMethod("SecVueSiz")>
    Public Shared Sub SecVueSiz()
        If SysLicValidate(32) Then SecCmdUtils.ViewResize()
    End Sub

#End Region

#Region "Surface Module"

    ''' <summary>
    ''' Surface commands check with 0 or 8, depending on the command. SurLidGnd and SurWebElv also
    ''' need SystemAssigned.
    ''' </summary>
    <CommandMethod("SurCatRep")>
    Public Shared Sub SurCatRep()
        If SysLicValidate(0) Then Application.ShowModalDialog(New SurCatchReport())
    End Sub

    <CommandMethod("SurCnvSec")>
    Public Shared Sub SurCnvSec()
        If SysLicValidate(8) Then SurCmdUtils.SectToPlan()
    End Sub

    <CommandMethod("SurConLab")>
    Public Shared Sub SurConLab()
        If SysLicValidate(8) Then SurCmdUtils.ContourLabels()
    End Sub

    <CommandMethod("SurCnvTyp")>
    Public Shared Sub SurCnvTyp()
        If SysLicValidate(0) Then SurCmdUtils.Convert()
    End Sub

    <CommandMethod("SurDelPts")>
    Public Shared Sub SurDelPts()
        If SysLicValidate(0) Then SurCmdUtils.DeletePoints()
    End Sub

    <CommandMethod("SurDrwBnd")>
    Public Shared Sub SurDrwBnd()
        If SysLicValidate(0) Then SurCmdUtils.DrawBoundary()
    End Sub

    <CommandMethod("SurDrwMes")>
    Public Shared Sub SurDrwMes()
        If SysLicValidate(0) Then SurCmdUtils.DrawMesh()
    End Sub

    <CommandMethod("SurEdgPrc")>
    Public Shared Sub SurEdgPrc()
        If SysLicValidate(0) Then SurCmdUtils.EdgeProcess()
    End Sub

    <CommandMethod("SurElvLab")>
    Public Shared Sub SurElvLab()
        If SysLicValidate(0) Then SurCmdUtils.ElevLabels()
    End Sub

    <CommandMethod("SurExpPts")>
    Public Shared Sub SurExpPts()
        If SysLicValidate(8) Then SurCmdUtils.ExportPts()
    End Sub

    <CommandMethod("SurExtObj")>
    Public Shared Sub SurExtObj()
        If SysLicValidate(0) Then Application.ShowModalDialog(New SurExtractObjs())
    End Sub

    <CommandMethod("SurFacCmd")>
    Public Shared Sub SurFacCmd()
        If SysLicValidate(8) Then SurCmdUtils.FaceCmds()
    End Sub

    <CommandMethod("SurFilCvt")>
    Public Shared Sub SurFilCvt()
        If SysLicValidate(8) Then Application.ShowModalDialog(New SurConvert())
    End Sub

    <CommandMethod("SurFilExp")>
    Public Shared Sub SurFilExp()
        If SysLicValidate(0) Then Application.ShowModalDialog(New SurFileExport())
    End Sub

    <CommandMethod("SurFilImp")>
    Public Shared Sub SurFilImp()
        If SysLicValidate(0) Then SurCmdUtils.Import()
    End Sub

    <CommandMethod("SurFilRev")>
    Public Shared Sub SurFilRev()
        If SysLicValidate(8) Then Application.ShowModalDialog(New SurReview())
    End Sub

    <CommandMethod("SurGrdEdt")>
    Public Shared Sub SurGrdEdt()
        If SysLicValidate(8) Then Application.ShowModalDialog(New SurGridEdit())
    End Sub

    <CommandMethod("SurGrdPth")>
    Public Shared Sub SurGrdPth()
        If SysLicValidate(8) Then Application.ShowModalDialog(New SurGradePath())
    End Sub

    <CommandMethod("SurGrdRec")>
    Public Shared Sub SurGrdRec()
        If SysLicValidate(8) Then Application.ShowModalDialog(New SurGridRecon())
    End Sub

    <CommandMethod("SurGrdVec")>
    Public Shared Sub SurGrdVec()
        If SysLicValidate(8) Then Application.ShowModalDialog(New SurGradeVecs())
    End Sub

    <CommandMethod("SurIncVol")>
    Public Shared Sub SurIncVol()
        If SysLicValidate(0) Then Application.ShowModalDialog(New SurVolumeIncr())
    End Sub

    <CommandMethod("SurLidCom")>
    Public Shared Sub SurLidCom()
        If SysLicValidate(8) Then SurLidarUtils.CombineFiles()
    End Sub

    <CommandMethod("SurLidCnv")>
    Public Shared Sub SurLidCnv()
        If SysLicValidate(8) Then SurLidarUtils.ConvertFiles()
    End Sub

    <CommandMethod("SurLidCol")>
    Public Shared Sub SurLidCol()
        If SysLicValidate(8) Then SurLidarUtils.ColorByImage()
    End Sub

    <CommandMethod("SurLidCrp")>
    Public Shared Sub SurLidCrp()
        If SysLicValidate(8) Then SurLidarUtils.CropBoundary()
    End Sub

    <CommandMethod("SurLidEdt")>
    Public Shared Sub SurLidEdt()
        If SysLicValidate(8) Then
            ' Build-once palette held in a public field, like the cursor and GPS trackers.
            If CurLidEdt Is Nothing Then
                CurLidEdt = New PaletteSet("SurLidEdt", New Guid("A515518E-6847-4603-9422-6DA10870940E"))
                Dim CurMem = New SurLidarEdit()
                CurLidEdt.Add("SurLidEdt", CurMem) : CurLidEdt.MinimumSize = New Size(200, 250)
            End If
            CurLidEdt.Visible = True
        End If
    End Sub

    <CommandMethod("SurLidExt")>
    Public Shared Sub SurLidExt()
        If SysLicValidate(8) Then SurLidarUtils.ExtractOpts()
    End Sub

    <CommandMethod("SurLidGnd")>
    Public Shared Sub SurLidGnd()
        ' Same nested single-line If as the other assigned-system checks. The message appears only
        ' after the license check passes.
        If SysLicValidate(8) Then If SystemAssigned() Then SurLidarUtils.ClassGround() Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

    <CommandMethod("SurLidLst")>
    Public Shared Sub SurLidLst()
        If SysLicValidate(8) Then SurLidarUtils.ListReport()
    End Sub

    <CommandMethod("SurLidMak")>
    Public Shared Sub SurLidMak()
        If SysLicValidate(8) Then SurLidarUtils.DrawingMake()
    End Sub

    <CommandMethod("SurLidPad")>
    Public Shared Sub SurLidPad()
        If SysLicValidate(8) Then SurLidarUtils.BuildingPads()
    End Sub

    <CommandMethod("SurLidPlt")>
    Public Shared Sub SurLidPlt()
        If SysLicValidate(8) Then SurLidarUtils.PlotPoints()
    End Sub

    <CommandMethod("SurLidPrj")>
    Public Shared Sub SurLidPrj()
        If SysLicValidate(8) Then SurLidarUtils.ProjectTo()
    End Sub

    <CommandMethod("SurLidRot")>
    Public Shared Sub SurLidRot()
        If SysLicValidate(8) Then SurLidarUtils.Rotate()
    End Sub

    <CommandMethod("SurLidScl")>
    Public Shared Sub SurLidScl()
        If SysLicValidate(8) Then SurLidarUtils.Scale()
    End Sub

    <CommandMethod("SurLidSpl")>
    Public Shared Sub SurLidSpl()
        If SysLicValidate(8) Then SurLidarUtils.SplitFile()
    End Sub

    <CommandMethod("SurLidTil")>
    Public Shared Sub SurLidTil()
        If SysLicValidate(8) Then SurLidarUtils.DrawTiles()
    End Sub

    <CommandMethod("SurManDia")>
    Public Shared Sub SurManDia()
        If SysLicValidate(8) Then Application.ShowModalDialog(New SurManager())
    End Sub

    <CommandMethod("SurMasPts")>
    Public Shared Sub SurMasPts()
        If SysLicValidate(8) Then Application.ShowModalDialog(New SurMassPoints())
    End Sub

    <CommandMethod("SurMulPrc")>
    Public Shared Sub SurMulPrc()
        If SysLicValidate(8) Then Application.ShowModalDialog(New SurMultiProc())
    End Sub

    <CommandMethod("SurMulCmd")>
    Public Shared Sub SurMulCmd()
        If SysLicValidate(0) Then SurCmdUtils.MultiCommands()
    End Sub

    <CommandMethod("SurMulDem")>
    Public Shared Sub SurMulDem()
        If SysLicValidate(0) Then SurCmdUtils.MultiDEM()
    End Sub

    <CommandMethod("SurPadDes")>
    Public Shared Sub SurPadDes()
        If SysLicValidate(8) Then Application.ShowModalDialog(New SurPadDesign())
    End Sub

    <CommandMethod("SurPthAud")>
    Public Shared Sub SurPthAud()
        If SysLicValidate(0) Then SurCmdUtils.PathAudit()
    End Sub

    <CommandMethod("SurPndDes")>
    Public Shared Sub SurPndDes()
        If SysLicValidate(0) Then Application.ShowModalDialog(New SurPondDesign())
    End Sub

    <CommandMethod("SurPndSpl")>
    Public Shared Sub SurPndSpl()
        If SysLicValidate(8) Then SurCmdUtils.SpillPoint()
    End Sub

    <CommandMethod("SurPntEdt")>
    Public Shared Sub SurPntEdt()
        If SysLicValidate(8) Then SurCmdUtils.PointEdit()
    End Sub

    <CommandMethod("SurPltAll")>
    Public Shared Sub SurPltAll()
        If SysLicValidate(8) Then Application.ShowModalDialog(New SurPlotAll())
    End Sub

    <CommandMethod("SurQuiMak")>
    Public Shared Sub SurQuiMak()
        If SysLicValidate(0) Then SurCmdUtils.QuickMake()
    End Sub

    <CommandMethod("SurShoSta")>
    Public Shared Sub SurShoSta()
        If SysLicValidate(0) Then SurCmdUtils.ShowStats()
    End Sub

    <CommandMethod("SurShpRed")>
    Public Shared Sub SurShpRed()
        If SysLicValidate(8) Then Application.ShowModalDialog(New SurShapeRead())
    End Sub

    <CommandMethod("SurSlpLab")>
    Public Shared Sub SurSlpLab()
        If SysLicValidate(0) Then SurCmdUtils.SlopeLabels()
    End Sub

    <CommandMethod("SurSolMak")>
    Public Shared Sub SurSolMak()
        If SysLicValidate(8) Then Application.ShowModalDialog(New SurMakeSolid())
    End Sub

    <CommandMethod("SurSolSpl")>
    Public Shared Sub SurSolSpl()
        If SysLicValidate(0) Then SurCmdUtils.SplitSolid()
    End Sub

    <CommandMethod("SurStyVis")>
    Public Shared Sub SurStyVis()
        If SysLicValidate(0) Then SurCmdUtils.Visibility()
    End Sub

    <CommandMethod("SurTrmBnd")>
    Public Shared Sub SurTrmBnd()
        If SysLicValidate(0) Then SurCmdUtils.TrimBounds()
    End Sub

    <CommandMethod("SurTinGrd")>
    Public Shared Sub SurTinGrd()
        If SysLicValidate(8) Then SurCmdUtils.TinToGrid()
    End Sub

    <CommandMethod("SurTinRec")>
    Public Shared Sub SurTinRec()
        If SysLicValidate(8) Then Application.ShowModalDialog(New SurTinRecon())
    End Sub

    <CommandMethod("SurTplDes")>
    Public Shared Sub SurTplDes()
        If SysLicValidate(8) Then Application.ShowModalDialog(New SurTplDesign())
    End Sub

    <CommandMethod("SurVolCal")>
    Public Shared Sub SurVolCal()
        If SysLicValidate(8) Then Application.ShowModalDialog(New SurVolumes())
    End Sub

    <CommandMethod("SurWebElv")>
    Public Shared Sub SurWebElv()
        If SysLicValidate(8) Then If SystemAssigned() Then Application.ShowModalDialog(New SurWebElev()) Else EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
    End Sub

#End Region

#Region "Civil3D Module"

    ''' <summary>
    ''' The only Civil3D command. It checks with 0.
    ''' </summary>
    <CommandMethod("CivNamRep")>
    Public Shared Sub CivObjRep()
        If SysLicValidate(0) Then Application.ShowModalDialog(New CivObjReplace())
    End Sub

#End Region

#Region "EPA/SWMM Module"

    ''' <summary>
    ''' Every EPA/SWMM command checks with 1.
    ''' </summary>
    <CommandMethod("EpaSwmImp")>
    Public Shared Sub EpaSwmImp()
        If SysLicValidate(1) Then Application.ShowModalDialog(New EpaSwmmImport())
    End Sub

    <CommandMethod("EpaSwmMak")>
    Public Shared Sub EpaSwmMak()
        If SysLicValidate(1) Then EpaSwmmCmdUtils.MakeInput()
    End Sub

    <CommandMethod("EpaSwmSur")>
    Public Shared Sub EpaSwmSur()
        If SysLicValidate(1) Then Application.ShowModalDialog(New EpaSwmmSurface())
    End Sub


#End Region

#Region "Geometry"

    ''' <summary>
    ''' Every Geometry command checks with 1.
    ''' </summary>
    <CommandMethod("CrvCalDia")>
    Public Shared Sub CrvCalDia()
        If SysLicValidate(1) Then Application.ShowModalDialog(New CrvCalcDia())
    End Sub

    <CommandMethod("CrvDrwTan")>
    Public Shared Sub CrvDrwTan()
        If SysLicValidate(1) Then CrvCmdUtils.DrawTangent()
    End Sub

    <CommandMethod("CrvGenCom")>
    Public Shared Sub CrvGenCom()
        If SysLicValidate(1) Then CrvCmdUtils.Complement()
    End Sub

    <CommandMethod("CrvQuiFit")>
    Public Shared Sub CrvQuiFit()
        If SysLicValidate(1) Then CrvCmdUtils.QuickFit()
    End Sub

    <CommandMethod("CrvGenDrl")>
    Public Shared Sub CrvGenDrl()
        If SysLicValidate(1) Then CrvCmdUtils.DirRadLen()
    End Sub

    <CommandMethod("CrvGenPpp")>
    Public Shared Sub CrvGenPpp()
        If SysLicValidate(1) Then CrvCmdUtils.PntPntPnt()
    End Sub

    <CommandMethod("CrvGenRdd")>
    Public Shared Sub CrvGenRdd()
        If SysLicValidate(1) Then CrvCmdUtils.RadDirDir()
    End Sub

    <CommandMethod("CrvGenRpp")>
    Public Shared Sub CrvGenRpp()
        If SysLicValidate(1) Then CrvCmdUtils.RadPntPnt()
    End Sub

    <CommandMethod("CrvGenPtt")>
    Public Shared Sub CrvGenPtt()
        If SysLicValidate(1) Then CrvCmdUtils.PntTanTan()
    End Sub

#End Region

#Region "General"
    ''' <summary>
    ''' General commands check with 1, except ImpMulFil, which passes 0. GenTblOut and TrmFxlCmd run
    ''' their helpers without any license check.
    ''' </summary>
    <CommandMethod("ImpMulFil")>
    Public Shared Sub ImpMulFil()
        If SysLicValidate(0) Then GenCmdUtils.ImportFiles()
    End Sub

    <CommandMethod("MapFilExp")>
    Public Shared Sub MapFilExp()
        If SysLicValidate(1) Then Application.ShowModalDialog(New MapExport())
    End Sub

    <CommandMethod("MapFilExt")>
    Public Shared Sub MapFilExt()
        If SysLicValidate(1) Then GenCmdUtils.FileExtents()
    End Sub

    <CommandMethod("MapFilGdb")>
    Public Shared Sub MapFilGdb()
        If SysLicValidate(1) Then Application.ShowModalDialog(New MapFileGdb())
    End Sub

    <CommandMethod("MapFilImp")>
    Public Shared Sub MapFilImp()
        If SysLicValidate(1) Then Application.ShowModalDialog(New MapImport())
    End Sub

    <CommandMethod("MapFilPub")>
    Public Shared Sub MapFilPub()
        If SysLicValidate(1) Then
            ' Two guards in order. ModelCount must report at least one model-space object, and
            ' then a drawing system must be assigned. Each failure echoes its own message.
            If ModelCount(ActEdt) > 0 Then
                If SystemAssigned() Then
                    Application.ShowModalDialog(New MapPublish())
                Else
                    EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
                End If
            Else
                EchoString(ActEdt, "DS> Current Drawing Appears Empty !!!", True)
            End If
        End If
    End Sub
    <CommandMethod("MapShpMan")>
    Public Shared Sub MapShpMan()
        If SysLicValidate(1) Then Application.ShowModalDialog(New MapShapeMan())
    End Sub

    <CommandMethod("ObjCrdTrn")>
    Public Shared Sub ObjCrdTrn()
        If SysLicValidate(1) Then GenCmdUtils.Transform()
    End Sub

    <CommandMethod("ObjOrdLay")>
    Public Shared Sub ObjOrdLay()
        If SysLicValidate(1) Then Application.ShowModalDialog(New DisOrdByLayer())
    End Sub

    <CommandMethod("GenDmsDec")>
    Public Shared Sub GenDmsDec()
        If SysLicValidate(1) Then
            ' Build-once palette with KeepFocus, like the GPS tracker.
            If DmsDec Is Nothing Then
                DmsDec = New PaletteSet("GenDmsDec", New Guid("A28C4761-6E7E-46AE-B61F-9C90064A9B71"))
                Dim DmsDrv = New GenDmsConv()
                DmsDec.Add("GenDmsDec", DmsDrv) : DmsDec.MinimumSize = New Size(525, 100) : DmsDec.KeepFocus = True
            End If
            DmsDec.Visible = True
        End If
    End Sub

    <CommandMethod("GenLtpLeg")>
    Public Shared Sub GenLtpLeg()
        If SysLicValidate(1) Then GenLegends.LtypeLegend()
    End Sub

    <CommandMethod("GenLtpMan")>
    Public Shared Sub GenLtpMan()
        If SysLicValidate(1) Then Application.ShowModalDialog(New GenLtpMan())
    End Sub

    <CommandMethod("GenPntExp")>
    Public Shared Sub GenPntExp()
        If SysLicValidate(1) Then GenCmdUtils.PointExport()
    End Sub

    <CommandMethod("GenPntImp")>
    Public Shared Sub GenPntImp()
        If SysLicValidate(1) Then GenCmdUtils.PointImport()
    End Sub

    <CommandMethod("GenRotDwg")>
    Public Shared Sub GenRotDwg()
        If SysLicValidate(1) Then GenCmdUtils.RotateDwg()
    End Sub

    <CommandMethod("GenSclXyz")>
    Public Shared Sub GenSclXyz()
        If SysLicValidate(1) Then GenCmdUtils.ScaleXYZ()
    End Sub

    <CommandMethod("GenSclUni")>
    Public Shared Sub GenSclUni()
        If SysLicValidate(1) Then GenCmdUtils.ScaleUnits()
    End Sub

    <CommandMethod("GenSymLeg")>
    Public Shared Sub GenSymLeg()
        If SysLicValidate(1) Then GenLegends.SymbolLegend()
    End Sub

    <CommandMethod("GenSymMan")>
    Public Shared Sub GenSymMan()
        If SysLicValidate(1) Then
            ' Build-once palette. The control is added under the key "SymbolMan", which differs
            ' from the set name.
            If LibSym Is Nothing Then
                LibSym = New PaletteSet("GenSymMan", New Guid("FEE01BD8-7EB6-472D-BB41-7F6F4C9A38A5"))
                Dim SymMan = New GenSymMan()
                LibSym.Add("SymbolMan", SymMan) : LibSym.MinimumSize = New Size(200, 100) : LibSym.KeepFocus = True
            End If
            LibSym.Visible = True
        End If
    End Sub

    <CommandMethod("GenTblOut")>
    Public Shared Sub GenTblOut()
        ' Runs without any SysLicValidate call.
        GenCmdUtils.TableOutput()
    End Sub

    ''' <summary>
    ''' UC is transparent, so unit conversion can run while another command is waiting for input.
    ''' </summary>
    <CommandMethod("UC", CommandFlags.Session Or CommandFlags.Transparent)>
    Public Shared Sub GenUniCnv()
        If SysLicValidate(1) Then GenCmdUtils.UnitConvert()
    End Sub

    <CommandMethod("GenVueFrm")>
    Public Shared Sub GenVueFrm()
        If SysLicValidate(1) Then GenCmdUtils.ViewFrameViews()
    End Sub

    <CommandMethod("TrmFxlCmd")>
    Public Shared Sub TrmFxlCmd()
        ' Runs without any SysLicValidate call.
        GenCmdUtils.TrimbleFXL()
    End Sub

#End Region


End Class
