' Registers the plug-in's command-line and LISP entry points and holds the update engine that
' refreshes drawing objects tagged with "DSCT_UPDATE" extended data. UpdSelLnk selects every
' tagged object and passes the ids to the list form of ObjectUpdate. That form opens one
' transaction, sends each object to the single-object form by the type code in its XData, and then
' works through the shared DelLst, SwpDic and SurLst those calls fill: it swaps replacement
' geometry into old ids, rebuilds linked TIN surfaces, erases leftovers and commits. Most other
' commands first pass SysLicValidate with a licence flag, and for coordinate-system work also
' Project.SystemAssigned. They then open a dialog, show a palette kept in a shared field, or call
' a routine in another utility module.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Civ = Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.Windows

Imports DotNetSupp

Imports TorneTix.AppLicense
Imports TorneTix.AppSupport
Imports TorneTix.SupExtBlockRec
Imports TorneTix.SupExtCurve
Imports TorneTix.SupExtDatabase
Imports TorneTix.SupExtEditor
Imports TorneTix.SupExtObjectId
Imports TorneTix.SupExtTable

''' <summary>
''' Every member shown is Shared, so the update queues and palette references below live for the
''' whole session and are shared by all open documents rather than kept per document.
''' </summary>
Public Class AppCommand

#Region "Object Update Procedures 2014-Sep-10"

    ''' <summary>
    ''' Ids queued for erasure at the end of a list update; the FLO case and the swap loop fill it,
    ''' and it is cleared at the start of each list run.
    ''' </summary>
    Private Shared DelLst As New List(Of ObjectId)
    ''' <summary>
    ''' Surface ids gathered from updated feature lines, each rebuilt after the swaps are done;
    ''' unlike the other two collections it is emptied after the rebuild loop, not at the start of a
    ''' run, so ids added by a direct single-object call outside a batch wait for the next batch.
    ''' </summary>
    Private Shared SurLst As New List(Of ObjectId)
    ''' <summary>
    ''' Maps the id of an existing offset object to the id of the freshly built replacement that
    ''' will take its place; keying by the old id means a second replacement for the same object in
    ''' one batch is erased instead of swapped.
    ''' </summary>
    Private Shared SwpDic As New Dictionary(Of ObjectId, ObjectId)

    ''' <summary>
    ''' Palette sets are created on first use by their commands and kept here, so running a command
    ''' again shows the same window instead of building another one.
    ''' </summary>
    Private Shared FltEdt As PaletteSet = Nothing
    Private Shared LnkIns As PaletteSet = Nothing
    Private Shared ThuRev As PaletteSet = Nothing
    ''' <summary>
    ''' CurTrk, GpsTrk, SelVue and CurLidEdt are public, so code outside this class can reach the
    ''' open palette through these fields once the matching command has created it.
    ''' </summary>
    Public Shared CurTrk As PaletteSet = Nothing
    Public Shared GpsTrk As PaletteSet = Nothing
    Public Shared SelVue As PaletteSet = Nothing
    Public Shared CurLidEdt As PaletteSet = Nothing
    Private Shared DmsDec As PaletteSet = Nothing
    Private Shared LibSym As PaletteSet = Nothing

    ' 2014-09-06 - Routine checks for 1st definition of "DSCT_UPDATE" XData
    ' 2014-09-10 - Routine changed from Function to Subroutine (still does updates)
    ' 2014-09-10 - Added SurLst to update surfaces before database object deletions

    ' entry point for all command"s designed to update one or more objects
    ' NOTE: uses "DSCT_UPDATE" XData (written to objects as "update definitions")
    ' Types "AC1" "AC2" "CLM" "FLO" "FL1" "FU1" "LL1" "PLG" "SO1" "ST1" "TAO" are supported
    ' invoked as follows:
    ' AppUpdLst              local global object to contain object ID"s to update
    ' AppCommand.ObjectUpdate(AppSupport.AppUpdLst)
    Public Shared Sub ObjectUpdate(ByVal OidCol As List(Of ObjectId))

        ' AppUpdAct is raised for the duration of the batch and lowered at the very end, after the
        ' regen.
        AppSupport.AppUpdAct = True

        ' Swap and delete queues start empty for each batch; SurLst is handled separately after
        ' its rebuild loop.
        DelLst.Clear()
        SwpDic.Clear()

        ' Locking the document lets the writes below go ahead when the batch is started from a
        ' palette, a modeless dialog or another context that does not already hold the document
        ' lock.
        Using ActDoc.LockDocument
            ' The single-object overload picks this transaction up through TopTransaction, so
            ' every per-object change, the swaps, the surface rebuilds and the erasures commit or
            ' roll back together.
            Using Dbt As Transaction = ActDbs.TransactionManager.StartTransaction()
                ' carry out single type updates
                For Each Oid As ObjectId In OidCol
                    ' Erased ids are skipped because the single-object overload opens each object
                    ' for write, which an erased object does not allow.
                    If Oid.IsErased Then
                        ' do nothing if object isn"t valid
                    Else ' object is valid
                        ' Per-object work records its deferred steps in DelLst, SwpDic and SurLst
                        ' instead of swapping feature-line offsets on the spot, so the loops below
                        ' see the results of the whole batch.
                        ObjectUpdate(Oid)
                    End If
                Next
                ' carry out swaps for all Replace types :)
                For Each RplKvp As KeyValuePair(Of ObjectId, ObjectId) In SwpDic
                    ' Key is the existing offset object that other data refers to by handle; Value
                    ' is the replacement that Offsets built in the FLO case.
                    Dim OldOid As ObjectId = RplKvp.Key
                    Dim NewOid As ObjectId = RplKvp.Value
                    ' The entity opened for write here is the replacement, the dictionary Value,
                    ' because SwapIdWith is called on it.
                    Dim OldEnt As Entity = Dbt.GetObject(NewOid, OpenMode.ForWrite)
                    ' Its id is queued before the swap, and SwapIdWith exchanges ids and handles
                    ' between the two objects, so afterwards the queued id names the superseded
                    ' geometry while the new geometry holds the old id and handle that stored
                    ' links resolve to.
                    DelLst.Add(OldEnt.ObjectId)
                    ' Both True arguments also exchange the extended data and extension
                    ' dictionaries in the swap.
                    OldEnt.SwapIdWith(OldOid, True, True)
                Next
                ' carry out surface rebuilds (should be last before deletes)
                For Each Oid As ObjectId In SurLst
                    ' Each id in SurLst is opened as a Civil surface; only TIN surfaces are
                    ' rebuilt, and other surface kinds pass through untouched.
                    Dim Sur As Civ.Surface = Dbt.GetObject(Oid, OpenMode.ForWrite)
                    If TypeOf (Sur) Is Civ.TinSurface Then
                        Dim TinSur As Civ.TinSurface = Sur
                        ' A snapshot is created when none exists so that RebuildSnapshot has one
                        ' to refresh; Rebuild then recomputes the surface after the snapshot step.
                        If Not TinSur.HasSnapshot Then TinSur.CreateSnapshot()
                        TinSur.RebuildSnapshot()
                        TinSur.Rebuild()
                    Else
                        ' do nothing, not a TIN Surface
                    End If
                Next
                ' carry out final ObjectErase actions to clean up
                SurLst.Clear()
                ' Erasure comes only now, after the swaps and rebuilds have run; ObjectErase
                ' receives each id from DelLst, which after a swap names the superseded geometry
                ' rather than the new offset.
                For Each Oid As ObjectId In DelLst
                    ObjectErase(ActDbs, Oid)
                Next
                ' Nothing is saved unless the whole batch reaches this commit; if an exception
                ' escapes first, the Using block disposes the transaction without committing and
                ' all changes of the batch are rolled back.
                Dbt.Commit()
            End Using
        End Using
        ' Regen and UpdateScreen run after the transaction and lock are released, so the display
        ' shows the committed geometry, including swapped offsets and rebuilt surfaces.
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.Regen()
        Autodesk.AutoCAD.ApplicationServices.Core.Application.UpdateScreen()
        ' AppSupport.AppUpdLst is emptied whichever list was passed in, so a caller that passes
        ' its own list, as UpdSelLnk does, still clears the shared one.
        AppSupport.AppUpdLst.Clear()
        AppSupport.AppUpdAct = False
    End Sub

    ' entry point for all command"s designed to update individual objects
    ' NOTE: uses "DSCT_UPDATE" XData (written to objects as "update definitions")
    Public Shared Sub ObjectUpdate(ByVal ObjOid As ObjectId)
        ' Invalid ids are ignored without any message; the FL1 case can pass one here when its
        ' stored handle does not resolve.
        If ObjOid.IsValid Then
            ' TopTransaction ties this overload to a transaction that is already open, such as the
            ' one the list overload starts; the FL1 case depends on this when it calls back into
            ' this method for the linked feature line.
            Dim Dbt As Transaction = ActDbs.TransactionManager.TopTransaction
            Dim Ent As Entity = Dbt.GetObject(ObjOid, OpenMode.ForWrite)
            ' XData for one application starts with the application name at index 0, so index 1
            ' holds the type code such as "FLO" and later indexes hold that type's parameters; an
            ' entity reaching this point is expected to carry DSCT_UPDATE XData.
            Dim XdtArr As Array = Ent.GetXDataForApplication("DSCT_UPDATE").AsArray
            Dim UpdTyp As String = CType(XdtArr(1), TypedValue).Value
            ' Type codes not listed below match no case, so the object is left as it is and only
            ' the Dispose at the end runs.
            Select Case UpdTyp
                Case Is = "AC1" ' Update Drawing Compass Marker type Cogo Object
                    ' AC1 needs exactly four items: application name, type code, the target
                    ' coordinate system code at index 2 and the label template at index 3; any
                    ' other length leaves the marker unchanged.
                    If XdtArr.Length = 4 Then ' make sure they are all there ! 
                        Dim SysDwg As String = Project.DwgCodeGet
                        ' The marker text is left alone when the drawing has no valid coordinate
                        ' system code, since the transform needs a source system.
                        If GenStrings.IsValid(SysDwg) Then
                            Dim StrSys As String = CType(XdtArr(2), TypedValue).Value
                            Dim StrTyp As String = CType(XdtArr(3), TypedValue).Value
                            Dim MrkObj As GeoPositionMarker = Ent
                            ' The marker position is converted from the drawing system to the
                            ' stored system, and TemplateUpdate fills the template with that
                            ' converted point, the system code and the AppAltDec setting to
                            ' produce the new text.
                            Dim InsPnt As Point3d = Project.TransformPoint(SysDwg, StrSys, MrkObj.Position)
                            MrkObj.Text = Project.TemplateUpdate(StrTyp, StrSys, InsPnt, AppSupport.AppAltDec)
                        End If
                    Else
                        ' improper XData :(
                    End If
                Case Is = "AC2" ' Update Cogo Point to current coordinate systems
                    ' AC2 fills a cogo point's user-defined properties with its location expressed
                    ' in each other coordinate system that the classification names.
                    If TypeOf (Ent) Is Civ.CogoPoint Then
                        Dim CogObj As Civ.CogoPoint = Ent
                        Dim SysDwg As String = Project.DwgCodeGet
                        If GenStrings.IsValid(SysDwg) Then
                            Dim CrePrefix As String = "C3DTools.AltCoord"
                            ' trap for creation of current UDF Classifications
                            Dim UdpCla As Civ.UDPClassification = Nothing
                            Dim UdpCfc As Civ.UDPClassificationCollection
                            UdpCfc = Civ.UDPClassificationCollection.GetPointUDPClassifications(ActDbs)
                            ' Nothing is written when the point classification named by CrePrefix
                            ' has not been created in this drawing.
                            If UdpCfc.Contains(CrePrefix) Then
                                UdpCla = UdpCfc.Item(CrePrefix)
                                ' Properties are visited by index, and each one can trigger its
                                ' own coordinate transform.
                                For UdpIdx As Integer = 0 To UdpCla.UDPs.Count - 1 ' look for matching UDPs
                                    ' Each property in this classification is cast to UDPDouble,
                                    ' so every member of the classification must be a
                                    ' double-valued property.
                                    Dim DblUdp As Civ.UDPDouble = UdpCla.UDPs.Item(UdpIdx)
                                    ' Property names follow the pattern system code, underscore,
                                    ' axis: "SYS2_Easting" splits into "SYS2" and "Easting". A
                                    ' name needs at least one underscore for SysCod(1) to exist.
                                    Dim SysCod As List(Of String) = New List(Of String)(DblUdp.Name.Split("_"c))
                                    ' Properties for the drawing's own system are skipped,
                                    ' compared without regard to case, because the point's own
                                    ' location already gives those values.
                                    If Not SysCod(0).ToUpper.Equals(SysDwg.ToUpper) Then
                                        ' The transform runs once per property, so a system with
                                        ' Northing, Easting and Elevation properties is
                                        ' transformed three times for the same point.
                                        Dim XyzPts As Point3d = Project.TransformPoint(SysDwg, SysCod(0), CogObj.Location)
                                        ' Y goes to Northing and X to Easting. Coordinate-typed
                                        ' properties take the value as is, latitude- or
                                        ' longitude-typed ones take it through
                                        ' GenDouble.ToRadians, and properties of other data types
                                        ' are left unchanged.
                                        Select Case SysCod(1)
                                            Case Is = "Northing"
                                                If DblUdp.DataType = Civ.AttributeTypeInfoDoubleDataType.Coordinate Then
                                                    CogObj.SetUDPValue(DblUdp, XyzPts.Y)
                                                ElseIf DblUdp.DataType = Civ.AttributeTypeInfoDoubleDataType.Latitude Then
                                                    CogObj.SetUDPValue(DblUdp, GenDouble.ToRadians(XyzPts.Y))
                                                End If
                                            Case Is = "Easting"
                                                If DblUdp.DataType = Civ.AttributeTypeInfoDoubleDataType.Coordinate Then
                                                    CogObj.SetUDPValue(DblUdp, XyzPts.X)
                                                ElseIf DblUdp.DataType = Civ.AttributeTypeInfoDoubleDataType.Longitude Then
                                                    CogObj.SetUDPValue(DblUdp, GenDouble.ToRadians(XyzPts.X))
                                                End If
                                            Case Is = "Elevation"
                                                ' Elevation takes Z directly, with no check of the
                                                ' property's data type.
                                                CogObj.SetUDPValue(DblUdp, XyzPts.Z)
                                        End Select
                                    End If
                                Next
                            End If
                        End If
                    End If
                Case Is = "CLM" ' cleanup multi-offset object
                    ' 2014-10-03 - Currently, not implemented, objects shouldn"t be created anymore
                Case "FLO" ' Feature Line Multi-Offsets
                    ' FLO links a feature line to its offset copies through a second XData
                    ' application. Its layout is the application name, a version, the offset type,
                    ' a count, and then one triple per offset.
                    Dim StlArr As Array = Ent.GetXDataForApplication("DSCT_FEALNKOFS").AsArray
                    If StlArr IsNot Nothing Then
                        Dim FlnObj As Curve = Ent
                        ' Only version "1.0" link data is processed; any other version goes
                        ' straight to the surface collection below.
                        If CType(StlArr.GetValue(1), TypedValue).Value = "1.0" Then ' backward compatibility
                            Dim OfsTyp As String = CType(StlArr.GetValue(2), TypedValue).Value
                            ' OfsCnt drives the loop, so the array must hold 4 + 3 × OfsCnt items;
                            ' a count of 2 needs 10 items, indexes 0 to 9.
                            Dim OfsCnt As Integer = CType(StlArr.GetValue(3), TypedValue).Value
                            For Idx As Integer = 1 To OfsCnt
                                ' Triples start at index 4: offset 1 reads items 4, 5 and 6, and
                                ' offset 2 reads 7, 8 and 9, which follows the four header items
                                ' at indexes 0 to 3.
                                Dim CurIdx As Integer = Idx * 3 + 1 ' Multiply increment * 3 then add 1
                                Dim OfsDis As Double = CType(StlArr.GetValue(CurIdx + 0), TypedValue).Value
                                Dim OfsSpc As Double = CType(StlArr.GetValue(CurIdx + 1), TypedValue).Value
                                Dim OfsHex As String = CType(StlArr.GetValue(CurIdx + 2), TypedValue).Value.ToString
                                ' Long.Parse with HexNumber keeps handles from 80000000 upward
                                ' positive, so the check below skips only a zero handle.
                                Dim OfsNum As Long = Long.Parse(OfsHex, Globalization.NumberStyles.HexNumber)
                                If OfsNum > 0 Then
                                    ' The handle is resolved without creating a new id, and the
                                    ' old offset is opened only for reading so its display
                                    ' properties can be copied.
                                    Dim OldOid As ObjectId = ActDbs.GetObjectId(False, New Handle(OfsNum), 0)
                                    Dim OldEnt As Entity = OldOid.GetObject(OpenMode.ForRead)
                                    ' Offsets builds fresh geometry from the current feature line
                                    ' with the stored type, distance and spacing; the old offset
                                    ' itself is not changed at this point.
                                    Dim NewOidCol As List(Of ObjectId) = Offsets(FlnObj, OfsTyp, OfsDis, OfsSpc)
                                    ' Only a single result can replace the old object one for one.
                                    ' Zero or several results are all queued for erasure, and the
                                    ' old offset stays as it is.
                                    If NewOidCol.Count = 1 Then ' update entity...
                                        ' The one new curve is opened for write so it can take the
                                        ' old offset's display settings.
                                        Dim NewEnt As Curve = NewOidCol.Item(0).GetObject(OpenMode.ForWrite)
                                        ' Colour, layer and linetype carry over so that, after the
                                        ' swap, the object under the old id looks the same as
                                        ' before.
                                        NewEnt.Color = OldEnt.Color
                                        NewEnt.LayerId = OldEnt.LayerId
                                        NewEnt.LinetypeId = OldEnt.LinetypeId
                                        ' When an earlier object in this batch already queued a
                                        ' replacement for this old offset, for example when two
                                        ' FL1 objects point at the same feature line, the later
                                        ' copy is erased instead of swapped a second time.
                                        If SwpDic.ContainsKey(OldOid) Then
                                            DelLst.Add(NewOidCol.Item(0))
                                        Else
                                            SwpDic.Add(OldOid, NewOidCol.Item(0))
                                        End If
                                    Else ' delete entirely they must be of the wrong type
                                        ' With zero results AddRange adds nothing; with two or
                                        ' more, every new object is queued for erasure.
                                        DelLst.AddRange(NewOidCol.ToArray)
                                    End If
                                End If
                            Next
                        End If
                    End If
                    ' Surface collection runs for any FLO entity that is a feature line, whether
                    ' or not offset data was found, so surfaces built from it are rebuilt after
                    ' the swaps in the list overload.
                    If TypeOf (Ent) Is Civ.FeatureLine Then
                        Dim FlnObj As Civ.FeatureLine = Ent
                        ' CivFeature.SurfaceIds supplies the surfaces linked to this feature line,
                        ' and each one goes into the shared SurLst.
                        For Each SurLnk As ObjectId In CivFeature.SurfaceIds(FlnObj)
                            SupExtObjectId.CheckAdd(SurLst, SurLnk)
                        Next
                    End If
                Case Is = "FL1" ' Update Entity reference from Feature Line data link
                    ' FL1 holds the hex handle of a feature line in item 2, read as a Long like the
                    ' FLO handles.
                    Dim FlnHex As String = CType(XdtArr(2), TypedValue).Value.ToString
                    Dim FlnNum As Long = Long.Parse(FlnHex, Globalization.NumberStyles.HexNumber)
                    ' The stored handle is resolved to an id in the active database without
                    ' creating a new one.
                    Dim FlnOid As ObjectId = ActDbs.GetObjectId(False, New Handle(FlnNum), 0)
                    ' Recursing lets the linked feature line run its own update, typically FLO,
                    ' inside the same transaction and with the same shared queues, so its swaps
                    ' and surface rebuilds join this batch.
                    ObjectUpdate(FlnOid)
                Case Is = "FU1" ' Update Field reference from Drawing data link
                    ' FU1 refreshes fields: for a block reference it updates each attribute that
                    ' has fields, and for any other entity it updates the entity's own fields.
                    If TypeOf (Ent) Is BlockReference Then
                        Dim BlkRef As BlockReference = Ent
                        Using BlkRef
                            ' AttributeCollection yields ids; each attribute is opened and then
                            ' disposed in turn by its Using block.
                            For Each AttOid As ObjectId In BlkRef.AttributeCollection
                                ' Each attribute is opened for write because updating a field
                                ' rewrites the attribute's text.
                                Using AttRef As AttributeReference = AttOid.GetObject(OpenMode.ForWrite)
                                    If AttRef.HasFields Then
                                        SupExtText.FieldUpdate(AttRef)
                                    End If
                                End Using
                            Next
                        End Using
                    Else
                        If Ent.HasFields Then
                            SupExtText.FieldUpdate(Ent)
                        End If
                    End If
                Case Is = "LL1" ' Update Line Legend (Entity color/linetypes)
                    ' LL1 rebuilds a linetype legend table: one sample block per linetype used in
                    ' model space, then one table row per linetype.
                    If TypeOf (Ent) Is Table Then
                        Dim TblObj As Table = Ent
                        ' XData items 2 to 4 hold the block name prefix, the block size used in
                        ' the table cell and the linetype scale for the sample line. Size and
                        ' scale are read as Single and widened with CDbl where a Double is needed.
                        Dim InpPre As String = CType(XdtArr(2), TypedValue).Value
                        Dim InpDim As Single = CType(XdtArr(3), TypedValue).Value
                        Dim InpLts As Single = CType(XdtArr(4), TypedValue).Value
                        Dim BlkCmt As Dictionary(Of String, String) = BlockCommentDict(ActDbs, False, False)
                        Dim LtpCmt As Dictionary(Of String, String) = LtypeCommentDict(ActDbs, False)
                        Dim ModTbl As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                        Dim LtpSrt As New SortedDictionary(Of String, String)
                        ' Every model space entity is scanned. A BYLAYER linetype is replaced by
                        ' its layer's linetype so the legend lists what is actually drawn.
                        For Each MspOid As ObjectId In ModTbl
                            Dim MspEnt As Entity = MspOid.GetObject(OpenMode.ForRead)
                            Dim LtpStr As String = MspEnt.Linetype
                            If LtpStr.ToUpper = "BYLAYER" Then
                                Dim LayRec As LayerTableRecord = MspEnt.LayerId.GetObject(OpenMode.ForRead)
                                Dim LtpRec As LinetypeTableRecord = LayRec.LinetypeObjectId.GetObject(OpenMode.ForRead)
                                LtpStr = LtpRec.Name
                            End If
                            ' LtpCmt.Item needs every linetype name found in the drawing to be a
                            ' key in the comment dictionary. The sorted dictionary keeps one entry
                            ' per name, in the default string sort order.
                            If Not LtpSrt.ContainsKey(LtpStr) Then LtpSrt.Add(LtpStr, LtpCmt.Item(LtpStr))
                        Next
                        ' Remove returns False and changes nothing when no "ByLayer" key is
                        ' present.
                        LtpSrt.Remove("ByLayer")
                        ' The block table is opened for write so that BlockAdd can add sample
                        ' blocks that are missing.
                        Dim BlkTbl As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForWrite)
                        For Each Kvp As KeyValuePair(Of String, String) In LtpSrt
                            ' Sample block names are the upper-cased prefix plus the upper-cased
                            ' linetype name; prefix "LT_" and linetype "Hidden" give "LT_HIDDEN".
                            Dim BlkNam As String = InpPre.ToUpper + Kvp.Key.ToUpper
                            ' A new block gets a 10-unit horizontal line from 0,0 to 10,0. An
                            ' existing block is emptied and gets the same line again, so a changed
                            ' linetype scale appears on the next update.
                            If Not BlkTbl.Has(BlkNam) Then
                                Dim BtrOid As ObjectId = BlockAdd(ActDbs, BlkNam)
                                Dim BtrRec As BlockTableRecord = BtrOid.GetObject(OpenMode.ForWrite)
                                Dim LinEnt As Line = AddLine(BtrRec, 0, 0, 10, 0).GetObject(OpenMode.ForWrite)
                                LinEnt.Linetype = Kvp.Key
                                LinEnt.LinetypeScale = CDbl(InpLts)
                            Else ' empty the contents
                                Dim BtrRec As BlockTableRecord = BlockRecByName(ActDbs, BlkNam, OpenMode.ForWrite)
                                ' EmptyContents clears the old sample before the new line is
                                ' added, so repeated updates do not stack lines in the block.
                                EmptyContents(BtrRec, Nothing)
                                Dim LinEnt As Line = AddLine(BtrRec, 0, 0, 10, 0).GetObject(OpenMode.ForWrite)
                                LinEnt.Linetype = Kvp.Key
                                LinEnt.LinetypeScale = CDbl(InpLts)
                            End If
                        Next
                        ' The number of data rows is set to the number of linetypes before
                        ' filling. FirstRow gives the index where filling starts, and LtyIdx moves
                        ' down one row per linetype.
                        SetDataRowCount(TblObj, LtpSrt.Count, 1.0)
                        Dim LtyIdx As Integer = FirstRow(TblObj)
                        ' Rows are filled in the same sorted key order used to create the blocks.
                        For Each Kvp As KeyValuePair(Of String, String) In LtpSrt
                            For ColIdx As Integer = 0 To TblObj.Columns.Count - 1
                                Dim ColObj As Column = TblObj.Columns.Item(ColIdx)
                                Select Case ColObj.Name
                                    Case Is = "Example"
                                        ' Cells are matched by column name, so only columns named
                                        ' Example, Name or Description are filled. Symbol table
                                        ' names in AutoCAD ignore case, so the mixed-case name
                                        ' passed here refers to the upper-cased block created
                                        ' above.
                                        SetBlock(TblObj, LtyIdx, ColIdx, InpPre + Kvp.Key, InpDim)
                                    Case Is = "Name"
                                        TblObj.Cells.Item(LtyIdx, ColIdx).Value = Kvp.Key
                                    Case Is = "Description"
                                        TblObj.Cells.Item(LtyIdx, ColIdx).Value = Kvp.Value
                                End Select
                            Next
                            LtyIdx += 1
                        Next
                        ' GenerateLayout recalculates the table's layout after the rows have been
                        ' filled.
                        TblObj.GenerateLayout()
                    End If
                Case Is = "PLG" ' Update ArcPlan (Circular Arc)
                    ' Check for Arc vs. Line here!
                    If ObjOid.ObjectClass.Name = "AcDbArc" Then
                        ' The arc is opened through the id, separately from Ent, to get at the
                        ' arc-specific properties.
                        Dim ArcObj As Arc = ObjOid.GetObject(OpenMode.ForWrite)
                        Using ArcObj
                            Dim XDatArr As Array = Ent.GetXDataForApplication("DSCT_UPDATE").AsArray
                            Dim PntTyp As String = CType(XDatArr(2), TypedValue).Value
                            ' ObjMix2Oid turns each stored reference into an id. All three ids
                            ' must be valid for the locations to be read; otherwise the Point3d
                            ' variables keep their default value.
                            Dim PntCen As ObjectId = ObjMix2Oid(CType(XDatArr(3), TypedValue).Value)
                            Dim PntStr As ObjectId = ObjMix2Oid(CType(XDatArr(4), TypedValue).Value)
                            Dim PntEnd As ObjectId = ObjMix2Oid(CType(XDatArr(5), TypedValue).Value)
                            Dim PntArc As Point3d, PntBeg As Point3d, PntFin As Point3d
                            If PntCen.IsValid AndAlso PntStr.IsValid AndAlso PntEnd.IsValid Then
                                Dim CogCen As Civ.CogoPoint = PntCen.GetObject(OpenMode.ForRead)
                                PntArc = CogCen.Location
                                Dim CogStr As Civ.CogoPoint = PntStr.GetObject(OpenMode.ForRead)
                                PntBeg = CogStr.Location
                                Dim CogEnd As Civ.CogoPoint = PntEnd.GetObject(OpenMode.ForRead)
                                PntFin = CogEnd.Location
                            End If
                            ' SupExtPoint3d.IsValid decides whether the points were set, so the
                            ' arc is left unchanged when any of the cogo points could not be
                            ' resolved.
                            If SupExtPoint3d.IsValid(PntArc) AndAlso SupExtPoint3d.IsValid(PntBeg) AndAlso SupExtPoint3d.IsValid(PntFin) Then
                                ' Points are flattened to Z 0, and the three are passed in this
                                ' order to the three-point CircularArc3d constructor, which builds
                                ' an arc through them.
                                Using PlnArc As New CircularArc3d(SupExtPoint3d.Flattened(PntArc, 0), SupExtPoint3d.Flattened(PntBeg, 0), SupExtPoint3d.Flattened(PntFin, 0))
                                    ' CircularArc3d measures StartAngle and EndAngle from its
                                    ' ReferenceVector. Adding RotAng, the reference vector's angle
                                    ' in a plane built on the same centre and normal, restates
                                    ' those angles in that plane's axes for the Arc.
                                    Dim RotAng As Double = PlnArc.ReferenceVector.AngleOnPlane(New Plane(PlnArc.Center, PlnArc.Normal))
                                    ' RotAng is the angle between reference vector and the plane
                                    ArcObj.Center = PlnArc.Center
                                    ArcObj.Normal = PlnArc.Normal
                                    ArcObj.StartAngle = PlnArc.StartAngle + RotAng
                                    ArcObj.EndAngle = PlnArc.EndAngle + RotAng
                                    ArcObj.Radius = PlnArc.Radius
                                End Using
                            End If
                        End Using
                    ElseIf ObjOid.ObjectClass.Name = "AcDbLine" Then
                        ' The line variant reads its start and end references from items 2 and 3,
                        ' one index earlier than the arc layout, and keeps the cogo points'
                        ' elevations instead of flattening them.
                        Dim LinObj As Line = ObjOid.GetObject(OpenMode.ForWrite)
                        Using LinObj
                            Dim XDatArr As Array = Ent.GetXDataForApplication("DSCT_UPDATE").AsArray
                            Dim PntStr As ObjectId = ObjMix2Oid(CType(XDatArr(2), TypedValue).Value)
                            Dim PntEnd As ObjectId = ObjMix2Oid(CType(XDatArr(3), TypedValue).Value)
                            Dim PntBeg As Point3d, PntFin As Point3d
                            If PntStr.IsValid AndAlso PntEnd.IsValid Then
                                Dim CogStr As Civ.CogoPoint = PntStr.GetObject(OpenMode.ForRead)
                                PntBeg = CogStr.Location
                                Dim CogEnd As Civ.CogoPoint = PntEnd.GetObject(OpenMode.ForRead)
                                PntFin = CogEnd.Location
                            End If
                            If SupExtPoint3d.IsValid(PntBeg) AndAlso SupExtPoint3d.IsValid(PntFin) Then
                                ' Start and end come directly from the point locations, Z
                                ' included, and are set only when both were resolved.
                                LinObj.StartPoint = PntBeg
                                LinObj.EndPoint = PntFin
                            End If
                        End Using
                    End If
                Case Is = "SO1" ' Update Cogo Object Station/Offset
                    ' SO1 writes the station and offset of a cogo point, measured against the
                    ' alignment referenced in XData item 2, into its user-defined properties.
                    Dim PntNam As Object = CType(XdtArr(2), TypedValue).Value
                    Dim PntObj As ObjectId = ObjMix2Oid(PntNam)
                    ' Only cogo points are labelled; other entities carrying SO1 data are skipped.
                    If TypeOf (Ent) Is Civ.CogoPoint Then
                        Dim CgoObj As Civ.CogoPoint = Ent
                        Dim AliSta As Double, AliOfs As Double
                        ' StationOffset takes northing (Y) before easting (X). When it returns
                        ' False, nothing on the point is written.
                        If Alignments.StationOffset(PntObj, CgoObj.Location.Y, CgoObj.Location.X, AliSta, AliOfs) Then
                            ' The station text uses MapDefault.AliStaFmt as its numeric format
                            ' string.
                            Dim AliStr As String = AliSta.ToString(MapDefault.AliStaFmt)
                            ' The offset text uses the absolute value in the drawing's linear unit
                            ' format; the side is shown by the token handled below.
                            Dim AliDst As String = Math.Abs(AliOfs).ToString(GenFormat.FormatStr(ActDbs.Lunits, False))
                            ' Templates come from MapDefault: "[ST]" is replaced by the formatted
                            ' station and "[OF]" by the offset distance.
                            Dim AliLab As String = MapDefault.AliStaTpl.Replace("[ST]", AliStr)
                            Dim AliOut As String = MapDefault.AliOfsTpl.Replace("[OF]", AliDst)
                            ' Select Case True runs only the first branch that matches, so a
                            ' template containing both "L/R" and "+/-" gets only its L/R token
                            ' replaced. An offset of -12 with an L/R template gives the distance
                            ' followed by "L"; a zero offset removes the token.
                            Select Case True
                                Case Is = AliOut.Contains("L/R")
                                    Select Case AliOfs
                                        Case Is = 0.0
                                            AliOut = AliOut.Replace("L/R", "")
                                        Case Is < 0.0
                                            AliOut = AliOut.Replace("L/R", "L")
                                        Case Is > 0.0
                                            AliOut = AliOut.Replace("L/R", "R")
                                    End Select
                                Case Is = AliOut.Contains("+/-")
                                    Select Case AliOfs
                                        Case Is = 0.0
                                            AliOut = AliOut.Replace("+/-", "")
                                        Case Is < 0.0
                                            AliOut = AliOut.Replace("+/-", "-")
                                        Case Is > 0.0
                                            AliOut = AliOut.Replace("+/-", "+")
                                    End Select
                            End Select
                            Dim CrePrefix As String = "C3DTools.Alignment"
                            ' trap for creation of current UDF Classifications
                            Dim UdpCla As Civ.UDPClassification = Nothing
                            Dim UdpCfc As Civ.UDPClassificationCollection
                            UdpCfc = Civ.UDPClassificationCollection.GetPointUDPClassifications(ActDbs)
                            ' Nothing is written when the classification named by CrePrefix does
                            ' not exist in the drawing.
                            If UdpCfc.Contains(CrePrefix) Then
                                UdpCla = UdpCfc.Item(CrePrefix)
                                For UdpIdx As Integer = 0 To UdpCla.UDPs.Count - 1
                                    Dim UdpObj As Civ.UDP = UdpCla.UDPs.Item(UdpIdx)
                                    ' Properties are matched by exact name. The string properties
                                    ' get the formatted texts, while StaDbl and OfsDbl get the raw
                                    ' numbers, so OfsDbl keeps its sign.
                                    Select Case UdpObj.Name
                                        Case Is = "Station"
                                            Dim UdpEnt As Civ.UDPString = UdpObj
                                            CgoObj.SetUDPValue(UdpEnt, AliLab)
                                        Case Is = "Offset"
                                            Dim UdpEnt As Civ.UDPString = UdpObj
                                            CgoObj.SetUDPValue(UdpEnt, AliOut)
                                        Case Is = "StaDbl"
                                            Dim UdpEnt As Civ.UDPDouble = UdpObj
                                            CgoObj.SetUDPValue(UdpEnt, AliSta)
                                        Case Is = "OfsDbl"
                                            Dim UdpEnt As Civ.UDPDouble = UdpObj
                                            CgoObj.SetUDPValue(UdpEnt, AliOfs)
                                    End Select
                                Next
                            End If
                        End If
                    End If
                Case Is = "ST1" ' Update Summary Count Table
                    ' ST1 rebuilds a count table of block inserts and point symbols, one sorted
                    ' row per name.
                    If TypeOf (Ent) Is Table Then
                        Dim TblObj As Table = Ent
                        ' Items 2 and 3 are "Y" flags, and any other value skips that source. Item
                        ' 4, when present, is the symbol scale for the table cells; otherwise the
                        ' scale stays 0.0.
                        Dim InsCnt As String = CType(XdtArr(2), TypedValue).Value
                        Dim PntCnt As String = CType(XdtArr(3), TypedValue).Value
                        Dim BlkScl As Double = 0.0
                        If XdtArr.Length > 4 Then BlkScl = CType(XdtArr(4), TypedValue).Value
                        Dim BlkCmt As Dictionary(Of String, String) = BlockCommentDict(ActDbs, False, False)
                        Dim ModTbl As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                        Dim SrtBlk As New SortedDictionary(Of String, Integer)
                        ' Counts from both sources are merged by name: 3 inserts of "TREE" and 2
                        ' point symbols "TREE" give one row with 5.
                        If InsCnt = "Y" Then
                            ' InsertCounts tallies block references in model space by name.
                            Dim BlkCnt As Dictionary(Of String, Integer) = InsertCounts(ModTbl)
                            For Each Kvp As KeyValuePair(Of String, Integer) In BlkCnt
                                If Not SrtBlk.ContainsKey(Kvp.Key) Then
                                    SrtBlk.Add(Kvp.Key, Kvp.Value)
                                Else
                                    SrtBlk.Item(Kvp.Key) += Kvp.Value
                                End If
                            Next
                        End If
                        If PntCnt = "Y" Then
                            ' Points.GetSymbols supplies counts keyed by symbol name, which are
                            ' added into the same dictionary.
                            Dim PntSym As Dictionary(Of String, Integer) = Points.GetSymbols
                            For Each Kvp As KeyValuePair(Of String, Integer) In PntSym
                                If Not SrtBlk.ContainsKey(Kvp.Key) Then
                                    SrtBlk.Add(Kvp.Key, Kvp.Value)
                                Else
                                    SrtBlk.Item(Kvp.Key) += Kvp.Value
                                End If
                            Next
                        End If
                        ' The row count is set to the number of merged names before filling, and
                        ' rows follow the sorted key order.
                        SetDataRowCount(TblObj, SrtBlk.Count, 1.0)
                        Dim CntIdx As Integer = FirstRow(TblObj)
                        For Each Kvp As KeyValuePair(Of String, Integer) In SrtBlk
                            For ColIdx As Integer = 0 To TblObj.Columns.Count - 1
                                Dim ColObj As Column = TblObj.Columns.Item(ColIdx)
                                Select Case ColObj.Name
                                    Case Is = "Symbol"
                                        ' Symbol cells show the block named by the row key at
                                        ' scale BlkScl, and Count cells get the integer total.
                                        SetBlock(TblObj, CntIdx, ColIdx, Kvp.Key, BlkScl)
                                    Case Is = "Name"
                                        TblObj.Cells.Item(CntIdx, ColIdx).Value = Kvp.Key
                                    Case Is = "Count"
                                        TblObj.Cells.Item(CntIdx, ColIdx).Value = Kvp.Value
                                    Case Is = "Description"
                                        ' Description is filled only for names found in the block
                                        ' comment dictionary; other cells keep whatever they held
                                        ' before.
                                        If BlkCmt.ContainsKey(Kvp.Key) Then
                                            TblObj.Cells.Item(CntIdx, ColIdx).Value = BlkCmt.Item(Kvp.Key)
                                        End If
                                End Select
                            Next
                            CntIdx += 1
                        Next
                    End If
                ' TAO redraws text placed along a curve inside the block that this entity
                ' references; XData items 2 to 8 hold the text parameters.
                Case Is = "TAO" ' Update Block Reference with Drawn Text
                    Dim DidDel As Boolean = False
                    Dim TxtPar As New DrwTxtAlong.TextParameters
                    TxtPar.DrwStr = CType(XdtArr(2), TypedValue).Value
                    TxtPar.LinPos = CType(XdtArr(3), TypedValue).Value
                    TxtPar.SpcFac = CType(XdtArr(4), TypedValue).Value
                    TxtPar.TxtHgt = CType(XdtArr(5), TypedValue).Value
                    ' The text style reference is stored as text and turned into an id through
                    ' ObjMix2Oid.
                    TxtPar.TxtSty = ObjMix2Oid(CType(XdtArr(6), TypedValue).Value.ToString)
                    TxtPar.TxtRev = CType(XdtArr(7), TypedValue).Value
                    TxtPar.VerOfs = CType(XdtArr(8), TypedValue).Value
                    ' The entity is cast to BlockReference without a type test, so objects tagged
                    ' TAO must be block references.
                    Dim BlkRef As BlockReference = Ent
                    ' The block definition is opened for write because its contents are replaced
                    ' below.
                    Dim BlkBtr As BlockTableRecord = BlkRef.BlockTableRecord.GetObject(OpenMode.ForWrite)
                    ' A nearest-point snap from the block position finds the point on the
                    ' underlying curve. A 0.2 by 0.2 window around that point is then used to pick
                    ' the curve.
                    Dim PntObj As Point3d = GetOsnap(ActEdt, BlkRef.Position, "_nea", True)
                    Dim PntMin As New Point3d(PntObj.X - 0.1, PntObj.Y - 0.1, PntObj.Z)
                    Dim PntMax As New Point3d(PntObj.X + 0.1, PntObj.Y + 0.1, PntObj.Z)
                    Dim BnrObj As New Extents3d(PntMin, PntMax)
                    Dim SelFlt As New List(Of TypedValue)
                    ' The filter limits the crossing selection to the entity types listed by
                    ' CurveSelect.
                    SelFlt.Add(New TypedValue(DxfCode.Start, CurveSelect)) ' only line-like objects
                    Dim SelFil As New SelectionFilter(SelFlt.ToArray)
                    ' Window selection goes through the editor and works on what is displayed, so
                    ' a curve outside the current view is not found and the MText fallback is
                    ' used.
                    Dim SelRes As PromptSelectionResult = ActEdt.SelectCrossingWindow(BnrObj.MinPoint, BnrObj.MaxPoint, SelFil)
                    ' Text follows the curve only when exactly one curve crosses the window; none
                    ' or several fall through to the MText label below.
                    If SelRes.Value IsNot Nothing AndAlso SelRes.Value.GetObjectIds.Length = 1 Then
                        EmptyContents(BlkBtr, Nothing) ' delete original contents
                        Dim CrvOid As ObjectId = SelRes.Value.GetObjectIds()(0)
                        Dim CrvEnt As Curve = CrvOid.GetObject(OpenMode.ForRead)
                        ' DrwTxtAlong.Text builds the text objects from the curve, the snapped
                        ' point and the stored parameters.
                        Dim EntCol As List(Of DBText) = DrwTxtAlong.Text(CrvEnt, PntObj, TxtPar)
                        Dim LocBlk As Point3d = BlkRef.Position
                        Dim LocPnt As Point3d = New Point3d(0, 0, 0)
                        ' The texts are built in drawing coordinates. Shifting them by the vector
                        ' from the block position to the origin puts them in block-definition
                        ' coordinates: with the block at 100,50, text at 105,52 moves to 5,2.
                        Dim MovVct As Vector3d = LocBlk.GetVectorTo(LocPnt)
                        For Each TxtEnt As DBText In EntCol
                            TxtEnt.TransformBy(Matrix3d.Displacement(MovVct))
                            BlkBtr.AppendEntity(TxtEnt)
                            ' Each new text is appended to the block definition and registered
                            ' with the open transaction.
                            Dbt.AddNewlyCreatedDBObject(TxtEnt, True)
                        Next
                        ' SupExtEntity.Update is called on the reference so it picks up the
                        ' changed definition.
                        SupExtEntity.Update(BlkRef)
                        DidDel = True
                    End If
                    ' The fallback keeps the block from staying empty. Its contents are cleared
                    ' and the string is added as top-left MText at the block origin, with the
                    ' stored height and style.
                    If Not DidDel Then ' add the label as mtext instead
                        EmptyContents(BlkBtr, Nothing)
                        Dim TxtObj As MText = AddMtext(BlkBtr, New Point3d(0, 0, 0), 0, AttachmentPoint.TopLeft, TxtPar.DrwStr).GetObject(OpenMode.ForWrite)
                        TxtObj.TextHeight = TxtPar.TxtHgt
                        TxtObj.TextStyleId = TxtPar.TxtSty
                        SupExtEntity.Update(BlkRef)
                    End If
            End Select
            ' Releases the entity wrapper opened at the top once its case has run.
            Ent.Dispose()
        End If
    End Sub

#End Region

#Region "Dataset Commands"

  ''' <summary>
  ''' LISP calls this as dsmw_maketin with one list argument: surface file paths first, then the
  ''' surface name and two corner points as the last three items.
  ''' </summary>
  <LispFunction("dsmw_maketin")> Public Shared Function dsmw_makesurface(ByVal ArgBuf As ResultBuffer) As ResultBuffer

    ' If TIN is created and has no errors then return 5021, else return 5019

    Dim Argarr As Array = ArgBuf.AsArray
    Dim surfaceisgood As Boolean = False
    Dim TypedValue As TypedValue
    Dim surf As String
    Dim sfile As String
    Dim j As Integer
    Dim ppextents As New Extents3d
    Dim flist As New List(Of String)
    Dim ptlist As List(Of Point3d)

    ' Parameters are read from the end of the array: Length-3 is the name, and Length-2 and
    ' Length-1 are the corners.
    TypedValue = Argarr(Argarr.Length - 3)
    surf = TypedValue.Value ' name is passsed as lisp string

    TypedValue = Argarr(Argarr.Length - 2)
    Dim p1 As Point3d = TypedValue.Value
    TypedValue = Argarr(Argarr.Length - 1)
    Dim p2 As Point3d = TypedValue.Value


    ' Items 1 through Length-5 are taken as paths, so index 0 and index Length-4 are not read.
    ' With 8 items, paths are 1 to 3, item 4 is skipped, and items 5 to 7 are the name and
    ' corners.
    For j = 1 To Argarr.Length - 5 ' first items of list are lisp string of surface file paths
      TypedValue = Argarr(j)
      sfile = TypedValue.Value
      ' Forward slashes in LISP strings become backslashes, and paths that do not exist are
      ' dropped without any message.
      sfile = sfile.Replace("/", "\")

      If System.IO.File.Exists(sfile) = True Then flist.Add(sfile)

    Next

    If flist.Count > 0 Then ' at least one file with a surface

      ' Points from all the existing files are gathered into one list.
      ptlist = Surfaces.QuickCollect(flist)

      ' When both corners are valid, the points are limited to the box they span; otherwise every
      ' gathered point is used.
      If SupExtPoint3d.IsValid(p1) AndAlso SupExtPoint3d.IsValid(p2) Then
        Dim partextents As New Extents3d
        partextents.AddPoint(p1) : partextents.AddPoint(p2)
        ptlist = SupExtPoint3d.InteriorPts(ptlist, partextents)
      End If
      ' No TIN is attempted when no point remains, so the failure code is returned.
      If ptlist.Count > 0 Then
        surfaceisgood = Surfaces.QuickMakeTin(ptlist, surf)
      End If
    End If ' end check for zero files with surface

    If surfaceisgood = True Then
      Return New ResultBuffer(New TypedValue() {New TypedValue(5021)})
    Else
      Return New ResultBuffer(New TypedValue() {New TypedValue(5019)})
    End If

  End Function

#End Region

  ''' <summary>
  ''' Prints the picked object's runtime class name and DXF name, quoted and separated by a comma,
  ''' for example "AcDbLine","LINE" for a line.
  ''' </summary>
  <CommandMethod("PickTest")> Public Shared Sub PickTest()
    Dim PtEntRes As PromptEntityResult = ActEdt.GetEntity("PickIt: ")
    If PtEntRes.Status = PromptStatus.OK Then ' we got an object
      EchoString(ActEdt, _
                 """" & PtEntRes.ObjectId.ObjectClass.Name & """" & "," & _
                 """" & PtEntRes.ObjectId.ObjectClass.DxfName & """", True _
      )
    End If
  End Sub

  <CommandMethod("TestGM")> Public Shared Sub TestGM()
  End Sub

  <CommandMethod("UpdSelLnk")> Public Shared Sub UpdSelLnk()
    ' Updates all drawing objects populated with the hidden "DSCT_UPDATE" XDATA
    Dim FltLst As New List(Of TypedValue)

    ' ExtendedDataRegAppName matches entities that carry XData for this application, whatever that
    ' XData contains.
    FltLst.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))

    Dim UpdFil As New SelectionFilter(FltLst.ToArray)
    ' SelectAll searches the whole drawing, not just the view; Value is Nothing when no object
    ' matches.
    Dim SelSet As PromptSelectionResult = ActEdt.SelectAll(UpdFil)

    If SelSet.Value IsNot Nothing Then
      ' The ids are copied into a list so the same count can be echoed before and after the
      ' update.
      Dim SelCol As New List(Of ObjectId)(SelSet.Value.GetObjectIds)
      EchoString(ActEdt, "DS> Updating (" & SelCol.Count & ") Objects ... ", False)
      ' DoEvents lets the progress text appear before the update starts.
      GenSystem.DoEvents()
      ObjectUpdate(SelCol)
      EchoString(ActEdt, "DS> Updating (" & SelCol.Count & ") Objects ... Done.", True)
      GenSystem.DoEvents()
    Else
      EchoString(ActEdt, "DS> No Updateable Objects Found !!!", True)
      GenSystem.DoEvents()
    End If
  End Sub

    <CommandMethod("AboutTorneTix")> Public Shared Sub AppShoAbo()
        ShowModalDialog(New AppAbout)
    End Sub
    <CommandMethod("AppShoHlp")> Public Shared Sub AppShoHlp()
        ShowHelp(ActEdt, "@support")
    End Sub
    <CommandMethod("GMCLEAR")> Public Shared Sub GMCLEAR()
        DrawClear(ActEdt)
    End Sub
    ''' <summary>
    ''' Reloads the menu group named by MenNam from a .cuix file in the plug-in assembly's folder,
    ''' then adds its menus to the menu bar.
    ''' </summary>
    <CommandMethod("GMCUI")> Public Shared Sub GMCUI() ' Mod History: 2014-10-03 changed to cuix file
        ' Create and add pull-down menu to the menu bar
        Const MenNam As String = "C3DTools"
        Dim MenFil As String = My.Application.Info.DirectoryPath & "\"
        Dim MenBrs As Object = Nothing
        Dim MenCol As Object
        Dim MenRes As Object
        ' Group names are compared without regard to case; a matching group is unloaded first so
        ' the file is not loaded into two groups.
        For Each MenCol In Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.MenuGroups
            If MenCol.Name.ToUpper = MenNam.ToUpper Then
                MenBrs = MenCol
                Exit For
            End If
        Next
        If MenBrs IsNot Nothing Then
            MenBrs.Unload()
        End If
        ' MenBrs and MenRes are late-bound Object variables, so Load, Menus and InsertInMenuBar
        ' are resolved at run time; each menu is inserted at menu bar index 99.
        MenBrs = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.MenuGroups.Load(MenFil & MenNam & ".cuix")
        For Each MenRes In MenBrs.Menus
            MenRes.InsertInMenuBar(99)
        Next MenRes
    End Sub

  <CommandMethod("GMGETKEY")> Public Shared Sub GMGETKEY()
    ' The key text comes from GenSystem.GetMacAddress and is shown as the message box title; an
    ' invalid string gives the failure message instead.
    Dim PasTxt As String = GenSystem.GetMacAddress()
    If GenStrings.IsValid(PasTxt) Then
      MsgBox("Key Copied To Clipboard ... Ready To Paste", MsgBoxStyle.Exclamation, PasTxt)
    Else
      MsgBox("Unable To Obtain Key ... Failed !!!", MsgBoxStyle.Critical)
    End If
  End Sub

  ' Alignment Library Commands ========================================================== '

  <CommandMethod("AliBlkPlc")> Public Shared Sub AliBlkPlc() ' Open the block placement dialog
    ' Alignment commands pass LicFlags.Alignment to SysLicValidate before doing anything, and a
    ' failed check just ends the command.
    If SysLicValidate(LicFlags.Alignment) Then
      ShowModalDialog(New AliBlkPlace)
    End If
  End Sub

  <CommandMethod("AliCnvEnt")> Public Shared Sub AliCntEnt() ' Perform Command
    If SysLicValidate(LicFlags.Alignment) Then AliCmdUtils.ConvertEnts()
  End Sub

  <CommandMethod("AliDetRep")> Public Shared Sub AliDetRep() ' Perform Detailed Report
    If SysLicValidate(LicFlags.Alignment) Then
      ShowModalDialog(New AliDetReport)
    End If
  End Sub

  <CommandMethod("AliLabMov")> Public Shared Sub AliLabMov() ' Perform Command
    If SysLicValidate(LicFlags.Alignment) Then AliCmdUtils.LabelMove()
  End Sub

  <CommandMethod("AliLabEdg")> Public Shared Sub AliLabEdg() ' Perform Command
    If SysLicValidate(LicFlags.Alignment) Then
      ShowModalDialog(New AliLabEdges)
    End If
  End Sub

  <CommandMethod("AliLabOfs")> Public Shared Sub AliLabOfs() ' Perform Command
    If SysLicValidate(LicFlags.Alignment) Then AliCmdUtils.LabelStaOfs()
  End Sub

  <CommandMethod("AliMakPol")> Public Shared Sub AliMakPol() ' Perform Command
    If SysLicValidate(LicFlags.Alignment) Then AliCmdUtils.CreatePolys()
  End Sub

  <CommandMethod("AliPntAdd")> Public Shared Sub AliPntAdd() ' Open the point add dialog
    If SysLicValidate(LicFlags.Alignment) Then
      ShowModalDialog(New AliPntAdd)
    End If
  End Sub
  <CommandMethod("AliPntImp")> Public Shared Sub AliPntImp() ' Import Points
    If SysLicValidate(LicFlags.Alignment) Then
      ShowModalDialog(New AliPntImport)
    End If
  End Sub
  <CommandMethod("AliPntInv")> Public Shared Sub AliPntInv() ' Inverse Points
    If SysLicValidate(LicFlags.Alignment) Then AliCmdUtils.PointInverse()
  End Sub
  <CommandMethod("AliPntRot")> Public Shared Sub AliPntRot() ' Rotate Points
    If SysLicValidate(LicFlags.Alignment) Then AliCmdUtils.RotatePts()
  End Sub
  <CommandMethod("AliSetPrp")> Public Shared Sub AliSetPrp() 'Open the properties editor dialog
    ' The properties dialog checks LicFlags.Always rather than the Alignment flag used by the
    ' commands around it.
    If SysLicValidate(LicFlags.Always) Then
      ShowModalDialog(New AliProperties)
    End If
  End Sub

  <CommandMethod("AliSmpFig")> Public Shared Sub AliSmpFig() 'Open the label generation dialog
    If SysLicValidate(LicFlags.Alignment) Then
      ShowModalDialog(New AliSample)
    End If
  End Sub

  <CommandMethod("AliSnpPts")> Public Shared Sub AliSnpPts() ' Snap Points (toggle)
    If SysLicValidate(LicFlags.Alignment) Then AliCmdUtils.SnapPoints()
  End Sub

  <CommandMethod("AliZomSta")> Public Shared Sub AliZomSta() ' Zoom plan to station
    If SysLicValidate(LicFlags.Alignment) Then AliCmdUtils.ZoomSta()
  End Sub


  ''' <summary>
  ''' The Transparent flag lets SO2 and SO3 run inside another command's prompt. StaOffTrans gets 2
  ''' here and 3 from SO3.
  ''' </summary>
  <CommandMethod("SO2", CommandFlags.Transparent)> Public Shared Sub StaOfs2D()
    If SysLicValidate(LicFlags.Alignment) Then AliCmdUtils.StaOffTrans(2)
  End Sub

  <CommandMethod("SO3", CommandFlags.Transparent)> Public Shared Sub StaOfs3D()
    If SysLicValidate(LicFlags.Alignment) Then AliCmdUtils.StaOffTrans(3)
  End Sub

  <CommandMethod("AliGenCmd")> Public Shared Sub AliGenCmd() ' Perform Command
    If SysLicValidate(LicFlags.Alignment) Then AliCmdUtils.GenCommand()
  End Sub

  <CommandMethod("AliJoiMul")> Public Shared Sub AliJoiMul() ' Perform Command
    If SysLicValidate(LicFlags.Alignment) Then AliCmdUtils.JoinMulti()
  End Sub

  <CommandMethod("AliPntUdp")> Public Shared Sub AliPntUdp() ' Perform Command
    If SysLicValidate(LicFlags.Alignment) Then AliCmdUtils.PointStaOfs()
  End Sub

  ' Drawing Library Commands ============================================================ '

  ' Drawing commands (alphabetical)

  <CommandMethod("DrwBufZon")> Public Shared Sub DrwBufZon()
    ' Drawing library commands are gated by LicFlags.NumShot.
    If SysLicValidate(LicFlags.NumShot) Then DrwCmdUtils.BufferZone()
  End Sub

  <CommandMethod("DrwFitLin")> Public Shared Sub DrwFitLin()
    If SysLicValidate(LicFlags.NumShot) Then DrwCmdUtils.BestFitLine()
  End Sub

  <CommandMethod("DrwMapGrd")> Public Shared Sub DrwMapGrd()
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New DrwMapGrid)
    End If
  End Sub

  <CommandMethod("DrwPlnMid")> Public Shared Sub DrwPlnMid()
    If SysLicValidate(LicFlags.NumShot) Then DrwCmdUtils.PolylineMidway()
  End Sub

  <CommandMethod("DrwPrkGeo")> Public Shared Sub DrwPrkGeo() ' Parking aisle geometry
    If SysLicValidate(LicFlags.NumShot) Then
      DrwParkMod.Parking()
    End If
  End Sub

  <CommandMethod("DrwSlpLin")> Public Shared Sub DrwSlpLin() 'Open the slope lines dialog
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New DrwSlopeLines)
    End If
  End Sub

  <CommandMethod("DrwThiPol")> Public Shared Sub DrwThiPol()
    If SysLicValidate(LicFlags.NumShot) Then DrwCmdUtils.ThiessenPolygons()
  End Sub

  <CommandMethod("DrwTxtAlo")> Public Shared Sub DrwTxtAlo()
    If SysLicValidate(LicFlags.NumShot) Then DrwTxtAlong.ObjectText()
  End Sub

  ' Entity Data Library Commands ======================================================== '

  ' Entity Data Processing Commands

  <CommandMethod("EntDatBrk")> Public Shared Sub EntDatBrk()
    ' Most entity data commands check LicFlags.Always; EntDatDrw and EntDatFlt check NumShot
    ' instead.
    If SysLicValidate(LicFlags.Always) Then
      EntDataCmds.Break()
    End If
  End Sub

  <CommandMethod("EntDatCon")> Public Shared Sub EntDatCon()
    If SysLicValidate(LicFlags.Always) Then
      ShowModalDialog(New EntDataCont)
    End If
  End Sub

  <CommandMethod("EntDatCpy")> Public Shared Sub EntDatCpy()
    If SysLicValidate(LicFlags.Always) Then
      EntDataCmds.Copy()
    End If
  End Sub
  <CommandMethod("EntDatCnv")> Public Shared Sub EntDatCnv()
    If SysLicValidate(LicFlags.Always) Then
      EntDataCmds.Convert()
    End If
  End Sub
  <CommandMethod("EntDatDel")> Public Shared Sub EntDatDel()
    If SysLicValidate(LicFlags.Always) Then
      EntDataCmds.Delete()
    End If
  End Sub
  <CommandMethod("EntDatDrw")> Public Shared Sub EntDatDrw()
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New EntDataDraw)
    End If
  End Sub
  <CommandMethod("EntDatElv")> Public Shared Sub EntDatElv()
    If SysLicValidate(LicFlags.Always) Then
      EntDataCmds.Elevate()
    End If
  End Sub
  <CommandMethod("EntDatExp")> Public Shared Sub EntDatExp()
    If SysLicValidate(LicFlags.Always) Then
      EntDataCmds.Explode()
    End If
  End Sub
  <CommandMethod("EntDatFlt")> Public Shared Sub EntDatFlt() ' 2014-06-18
    If SysLicValidate(LicFlags.NumShot) Then     ' Launch Floating Editor
      ' The palette is built only while FltEdt is Nothing, and later runs just make it visible
      ' again. The Guid identifies the palette set to the host so its layout can be kept between
      ' sessions.
      If FltEdt Is Nothing Then
        FltEdt = New PaletteSet _
         ("EntDatFlt", "EntDatFlt", New Guid("196cbe4c-d1ae-4042-924a-693ac7542b5c")) With
         {.Style = (PaletteSetStyles.Snappable Or
                    PaletteSetStyles.ShowPropertiesMenu Or
                    PaletteSetStyles.ShowAutoHideButton Or
                    PaletteSetStyles.ShowCloseButton),
           .MinimumSize = New Size(175, 75),
           .Visible = True
         }
        ' The hosted control fills the palette, and KeepFocus keeps keyboard focus in the palette
        ' when it is active.
        Dim FltCon As New EntDataFloat
        FltEdt.Add("EntDatFlt", FltCon)
        FltCon.Dock = DockStyle.Fill
        FltEdt.KeepFocus = True
      End If
      FltEdt.Visible = True
    End If
  End Sub

  <CommandMethod("EntDatFnd")> Public Shared Sub EntDatFnd()
    If SysLicValidate(LicFlags.Always) Then
      EntDataCmds.FindValue()
    End If
  End Sub

  <CommandMethod("EntDatMan")> Public Shared Sub EntDatMan()
    If SysLicValidate(LicFlags.Always) Then
      ShowModalDialog(New EntDataGrid)
    End If
  End Sub

  ' Entity Data Labeling Commands

  <CommandMethod("EntDatLab")> Public Shared Sub EntDatLab()
    If SysLicValidate(LicFlags.Always) Then
      ShowModalDialog(New EntDataLabel)
    End If
  End Sub
  <CommandMethod("EntDatLit")> Public Shared Sub EntDatLit()
    If SysLicValidate(LicFlags.Always) Then
      EntDataCmds.Highlight()
    End If
  End Sub

  ' Entity Data Reporting Commands

  ' 2014-06-04 Added command EntDatPrp
  <CommandMethod("EntDatPrp")> Public Shared Sub EntDatPrp()
    If SysLicValidate(LicFlags.Always) Then
      ShowModalDialog(New EntDataProp)
    End If
  End Sub

  ' Figure Library Commands ============================================================= '

  ' Figure Processing Commands

  <CommandMethod("FFV", CommandFlags.Transparent)>
  Public Shared Sub FigFolVtx()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Follow()
    End If
  End Sub
  <CommandMethod("FigAcqPrp")> Public Shared Sub FigAcqPrp()
    ' FigAcqPrp checks LicFlags.Explode, unlike the NumShot figure commands around it.
    If SysLicValidate(LicFlags.Explode) Then
      ShowModalDialog(New FigAcquireProps)
    End If
  End Sub

  <CommandMethod("FigAreSld")> Public Shared Sub FigAreSld()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.AreaSlide()
    End If
  End Sub

  <CommandMethod("FigAutCon")> Public Shared Sub FigAutCon()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Connect()
    End If
  End Sub

  <CommandMethod("FigBrkOpt")> Public Shared Sub FigBrkOpt()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Break()
    End If
  End Sub

  <CommandMethod("FigClsOpt")> Public Shared Sub FigClsOpt()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Close()
    End If
  End Sub
  <CommandMethod("FigChgOrg")> Public Shared Sub FigChgOrg() ' Perform Command
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Origin()
    End If
  End Sub
  <CommandMethod("FigCnvTyp")> Public Shared Sub FigCnvTyp()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Convert()
    End If
  End Sub

  <CommandMethod("FigConCnt")> Public Shared Sub FigConCnt() ' Figure Content Count
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New FigContentCount)
    End If
  End Sub

  <CommandMethod("FigDelLbl")> Public Shared Sub FigDelLbl()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.DeleteLabels()
    End If
  End Sub

  <CommandMethod("FigDatOut")> Public Shared Sub FigDatOut()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Output()
    End If
  End Sub

  <CommandMethod("FigDetRep")> Public Shared Sub FigDetRep()
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New FigDetReport)
    End If
  End Sub
  <CommandMethod("FigDifCmd")> Public Shared Sub FigDifCmd()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Difference()
    End If
  End Sub


  <CommandMethod("FigDrwMir")> Public Shared Sub FigDrwMir()
    ' FigDrwMir and FigSitCmd check LicFlags.Always rather than NumShot.
    If SysLicValidate(LicFlags.Always) Then
      FigCmdUtils.Mirror()
    End If
  End Sub
  <CommandMethod("FigDrwDay")> Public Shared Sub FigDrwDay()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Daylight()
    End If
  End Sub


  <CommandMethod("FigDrwOfs")> Public Shared Sub FigDrwOfs()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Offsets()
    End If
  End Sub

  <CommandMethod("FigDrwTrv")> Public Shared Sub FigDrwTrv()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Traverse()
    End If
  End Sub

  <CommandMethod("FigElvOpt")> Public Shared Sub FigElvOpt()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Elevations()
    End If
  End Sub

  <CommandMethod("FigExtInf")> Public Shared Sub FigExtInf()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Statistics()
    End If
  End Sub

  <CommandMethod("FigGeoAud")> Public Shared Sub FigGeoAud()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Audit()
    End If
  End Sub

  <CommandMethod("FigGrdElv")> Public Shared Sub FigGrdElv()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Grade()
    End If
  End Sub

  <CommandMethod("FigLabInf")> Public Shared Sub FigLabInf()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Overrules()
    End If
  End Sub

  <CommandMethod("FigLnkOfs")> Public Shared Sub FigLnkOfs()
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New FigLinkOffsets)
    End If
  End Sub

  <CommandMethod("FigMrkOpt")> Public Shared Sub FigMrkOpt()
    If SysLicValidate(LicFlags.NumShot) Then FigCmdUtils.Mark()
  End Sub

  <CommandMethod("FigPntRep")> Public Shared Sub FigPntRep()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.PointReport()
    End If
  End Sub

  <CommandMethod("FigPrjSur")> Public Shared Sub FigPrjSur()
    If SysLicValidate(LicFlags.NumShot) Then FigCmdUtils.Project()
  End Sub

  <CommandMethod("FigRemArc")> Public Shared Sub FigRemArc()
    If SysLicValidate(LicFlags.NumShot) Then FigCmdUtils.RemoveArcs()
  End Sub

  <CommandMethod("FigResArc")> Public Shared Sub FigResArc()
    If SysLicValidate(LicFlags.NumShot) Then FigCmdUtils.RestoreArcs()
  End Sub

  <CommandMethod("FigSelCmd")> Public Shared Sub FigSelCmd()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.SelectBy()
    End If
  End Sub

  <CommandMethod("FigSegAdj")> Public Shared Sub FigSegAdj()
    If SysLicValidate(LicFlags.NumShot) Then FigCmdUtils.Segment()
  End Sub

  <CommandMethod("FigSegRev")> Public Shared Sub FigSegRev()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Reverse()
    End If
  End Sub

  <CommandMethod("FigSegStr")> Public Shared Sub FigSegStr()
    If SysLicValidate(LicFlags.NumShot) Then FigCmdUtils.Straighten()
  End Sub

  <CommandMethod("FigSclOpt")> Public Shared Sub FigSclOpt() ' Scale Figure Command
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Scale()
    End If
  End Sub

  <CommandMethod("FigSetClk")> Public Shared Sub FigSetClk() ' Set clockwise of number of objects
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.SetClkWise()
    End If
  End Sub

  <CommandMethod("FigSitCmd")> Public Shared Sub FigSitCmd()
    If SysLicValidate(LicFlags.Always) Then
      FigCmdUtils.Site()
    End If
  End Sub
  <CommandMethod("FigSnpPts")> Public Shared Sub FigSnpPts()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Snap()
    End If
  End Sub
  <CommandMethod("FigSubDiv")> Public Shared Sub FigSubDiv()
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New FigSubdivide)
    End If
  End Sub

  <CommandMethod("FigSumRep")> Public Shared Sub FigSumRep()
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New FigSumReport)
    End If
  End Sub
  <CommandMethod("FigVtxCom")> Public Shared Sub FigVtxCom()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Commit()
    End If
  End Sub

  ' Figure Vertex Processing Commands

  <CommandMethod("FigVtxDel")> Public Shared Sub FigVtxDel()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Delete()
    End If
  End Sub
  <CommandMethod("FigVtxDen")> Public Shared Sub FigVtxDen()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Densify()
    End If
  End Sub
  <CommandMethod("FigVtxEdt")> Public Shared Sub FigVtxEdt()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.VertexEdit()
    End If
  End Sub
  <CommandMethod("FigVtxFil")> Public Shared Sub FigVtxFil()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Fillet()
    End If
  End Sub

  <CommandMethod("FigVtxIns")> Public Shared Sub FigVtxIns()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Insert()
    End If
  End Sub
  <CommandMethod("FigVtxLin")> Public Shared Sub FigVtxLin()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Linear()
    End If
  End Sub
  <CommandMethod("FigVtxTag")> Public Shared Sub FigVtxTag()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.TagEdit()
    End If
  End Sub
  <CommandMethod("FigVtxWed")> Public Shared Sub FigVtxWed()
    If SysLicValidate(LicFlags.NumShot) Then
      FigCmdUtils.Weed()
    End If
  End Sub

  ' Geology Library Commands ============================================================ '

  <CommandMethod("GeoBorCol")> Public Shared Sub GeoBorCol() ' Launches dialog
    ' Geology commands check LicFlags.Geology. GeoBorZom opens its dialog modeless through
    ' ShowModelessDialog, so the drawing stays usable while it is open.
    If SysLicValidate(LicFlags.Geology) Then
      ShowModalDialog(New GeoBoreColumns)
    End If
  End Sub
  <CommandMethod("GeoBorCyl")> Public Shared Sub GeoBorCyl() ' Launches dialog
    If SysLicValidate(LicFlags.Geology) Then
      ShowModalDialog(New GeoBoreCylinders)
    End If
  End Sub
  <CommandMethod("GeoBorEdt")> Public Shared Sub GeoBorEdt() ' Launches dialog
    If SysLicValidate(LicFlags.Geology) Then
      ShowModalDialog(New GeoBoreEditor)
    End If
  End Sub
  <CommandMethod("GeoBorExp")> Public Shared Sub GeoBorExp() ' Launches dialog
    If SysLicValidate(LicFlags.Geology) Then
      ShowModalDialog(New GeoBoreExport)
    End If
  End Sub
  <CommandMethod("GeoBorImp")> Public Shared Sub GeoBorImp() ' Launches dialog
    If SysLicValidate(LicFlags.Geology) Then
      ShowModalDialog(New GeoBoreImport)
    End If
  End Sub
  <CommandMethod("GeoBorPts")> Public Shared Sub GeoBorPts() ' Launches dialog
    If SysLicValidate(LicFlags.Geology) Then
      ShowModalDialog(New GeoBorePoints)
    End If
  End Sub
  <CommandMethod("GeoBorZom")> Public Shared Sub GeoBorZom() ' Launches dialog
    If SysLicValidate(LicFlags.Geology) Then
      ShowModelessDialog(New GeoBoreZoom)
    End If
  End Sub
  <CommandMethod("GeoStrEdt")> Public Shared Sub GeoStrEdt() ' Launches dialog
    If SysLicValidate(LicFlags.Geology) Then
      ShowModalDialog(New GeoStrataEditor)
    End If
  End Sub

  ' Image Library Commands ============================================================== '

  ' File related commands first

  <CommandMethod("ImgChgRes")> Public Shared Sub ImgChgRes()
    If SysLicValidate(LicFlags.NumShot) Then
      ImgCmdUtils.Resolution()
    End If
  End Sub
  <CommandMethod("ImgGeoIns")> Public Shared Sub ImgGeoIns()
    If SysLicValidate(LicFlags.NumShot) Then
      ' Image commands that depend on a coordinate system also need Project.SystemAssigned, and
      ' they echo a message instead when the drawing has none.
      If Project.SystemAssigned() Then
        ImgCmdUtils.GeoInsert()
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub

  <CommandMethod("ImgGpsUpd")> Public Shared Sub ImgGpsUpd()
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        ImgCmdUtils.GpsUpdate()
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub

  <CommandMethod("ImgLnkIns")> Public Shared Sub ImgLnkIns()
    If SysLicValidate(LicFlags.NumShot) Then
      ' Created on the first call and reused afterwards, with the hosted control added under the
      ' palette's command name.
      If LnkIns Is Nothing Then ' 2012-02-26 - Make Singleton
        LnkIns = New PaletteSet("ImgLnkIns", New Guid("dc9210a5-bf76-4053-9a8d-d5d906111573"))
        Dim InsCon As New ImgLinkInspect
        LnkIns.Add("ImgLnkIns", InsCon)
        LnkIns.MinimumSize = New Size(100, 100)
      End If
      LnkIns.Visible = True
    End If
  End Sub
  <CommandMethod("ImgPltRas")> Public Shared Sub ImgPltRas()
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New ImgPltRasters)
    End If
  End Sub
  <CommandMethod("ImgSymPlc")> Public Shared Sub ImgSymPlc()
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        ShowModalDialog(New ImgSymbols)
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub

  <CommandMethod("ImgThmRev")> Public Shared Sub ImgThmRev()
    If SysLicValidate(LicFlags.NumShot) Then
      If ThuRev Is Nothing Then ' 2012-02-26 - Make Singleton
        ThuRev = New PaletteSet("ImgThmRev", New Guid("FF118473-BAC8-425C-ADCC-B3FE4E71319E"))
        Dim RevCon As New ImgThumbReview
        ThuRev.Add("ImgThmRev", RevCon)
        ThuRev.MinimumSize = New Size(120, 100)
      End If
      ThuRev.Visible = True
    End If
  End Sub

  <CommandMethod("ImgTmsTil")> Public Shared Sub ImgTmsTil()
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        ShowModalDialog(New ImgTmsTiles)
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub
  <CommandMethod("ImgWldCmd")> Public Shared Sub ImgWldCmd()
    If SysLicValidate(LicFlags.NumShot) Then
      ImgCmdUtils.WorldCommand()
    End If
  End Sub
  <CommandMethod("ImgWmsGet")> Public Shared Sub ImgWmsGet()
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        ShowModalDialog(New ImgWmsBuild)
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub

  ' Labeling Library Commands =========================================================== '

  ' Tag Commands

  <CommandMethod("LabTagCon")> Public Shared Sub LabTagCon()
    If SysLicValidate(LicFlags.Always) Then
      CivCmdUtils.TagControl()
    End If
  End Sub

  ' Parcel Library Commands ============================================================= '

  ' Parcel Commands

  <CommandMethod("ParBrkAll")> Public Shared Sub ParBrkAll() 'Perform Command
    ' Parcel commands check LicFlags.Explode.
    If SysLicValidate(LicFlags.Explode) Then ParCmdUtils.BreakAll()
  End Sub

  <CommandMethod("ParCnvObj")> Public Shared Sub ParCnvObj()
    If SysLicValidate(LicFlags.Explode) Then ParCmdUtils.Convert()
  End Sub

  <CommandMethod("ParDedInp")> Public Shared Sub ParDedInp()
    If SysLicValidate(LicFlags.Explode) Then ParCmdUtils.DeedEntry()
  End Sub

  <CommandMethod("ParDetRep")> Public Shared Sub ParDetRep() 'Open the parcel report dialog
    If SysLicValidate(LicFlags.Explode) Then
      Dim PrcSiz As Long = 0
      ' A short transaction is opened only to count parcels, then committed because nothing
      ' changed. The report opens only when at least one parcel exists.
      Using Dbt As Transaction = ActDbs.TransactionManager.StartTransaction
        PrcSiz = Parcels.List().Count
        Dbt.Commit()
      End Using
      If PrcSiz > 0 Then
        ShowModalDialog(New ParDetReport)
      Else
        MsgBox("No Parcels Defined", MsgBoxStyle.Exclamation, "C3DTools")
      End If
    End If
  End Sub

  <CommandMethod("ParDrwPol")> Public Shared Sub ParDrwPol()
    If SysLicValidate(LicFlags.Explode) Then ParCmdUtils.DrawPolylines()
  End Sub

  <CommandMethod("ParDrwSet")> Public Shared Sub ParDrwSet()
    If SysLicValidate(LicFlags.Explode) Then ParCmdUtils.SetbackOffsets()
  End Sub

  <CommandMethod("ParManDia")> Public Shared Sub ParManDia() 'Open the parcel manager dialog
    If SysLicValidate(LicFlags.Explode) Then
      ShowModalDialog(New ParManager)
    End If
  End Sub

  <CommandMethod("ParRedTxt")> Public Shared Sub ParRedTxt() 'Open the parcel legal text reader dialog
    If SysLicValidate(LicFlags.Explode) Then
      ShowModalDialog(New ParLegReader)
    End If
  End Sub

  <CommandMethod("ParShpRed")> Public Shared Sub ParShpRed()
    If SysLicValidate(LicFlags.Explode) Then
      ShowModalDialog(New ParShapeRead)
    End If
  End Sub

  <CommandMethod("ParShpWrt")> Public Shared Sub ParShpWrt()
    If SysLicValidate(LicFlags.Explode) Then
      ShowModalDialog(New ParShapeWrite)
    End If
  End Sub

  <CommandMethod("ParSumRep")> Public Shared Sub ParSumRep() 'Open the parcel report dialog
    If SysLicValidate(LicFlags.Explode) Then
      Dim PrcSiz As Long = 0
      Using Dbt As Transaction = ActDbs.TransactionManager.StartTransaction
        PrcSiz = Parcels.List().Count
        Dbt.Commit()
      End Using
      If PrcSiz > 0 Then
        ShowModalDialog(New ParSumReport)
      Else
        MsgBox("No Parcels Defined", MsgBoxStyle.Exclamation, "C3DTools")
      End If
    End If
  End Sub

  <CommandMethod("ParWrtDes")> Public Shared Sub ParWrtDes() 'Open the parcel legal text creator dialog
    If SysLicValidate(LicFlags.Explode) Then
      ShowModalDialog(New ParLegWriter)
    End If
  End Sub

  ' Parcel Editing Commands

  <CommandMethod("ParDelMul")> Public Shared Sub ParDelMul() 'Perform Command
    If SysLicValidate(LicFlags.Explode) Then ParCmdUtils.DeleteMulti()
  End Sub
  <CommandMethod("ParLabMul")> Public Shared Sub ParLabMul() 'Perform Command
    If SysLicValidate(LicFlags.Explode) Then ParCmdUtils.LabelMulti()
  End Sub

  <CommandMethod("ParObjDat")> Public Shared Sub ParObjDat() 'Open the object data dialog
    If SysLicValidate(LicFlags.Explode) Then ShowModalDialog(New ParObjData)
  End Sub

  <CommandMethod("ParRenMul")> Public Shared Sub ParRenMul() 'Perform Command
    If SysLicValidate(LicFlags.Explode) Then ParCmdUtils.RenameMulti()
  End Sub

  <CommandMethod("ParTagOpt")> Public Shared Sub ParTagOpt()
    If SysLicValidate(LicFlags.Explode) Then ParCmdUtils.TagOptions()
  End Sub

  <CommandMethod("ParSelMul")> Public Shared Sub ParSelMul() 'Perform Command
    If SysLicValidate(LicFlags.Explode) Then ParCmdUtils.SelectMulti()
  End Sub

  <CommandMethod("ParSitRep")> Public Shared Sub ParSitRep()
    If SysLicValidate(LicFlags.Explode) Then ParCmdUtils.SiteReport()
  End Sub

  ' Pipe Library Commands =============================================================== '

  ' Pipe Framework Features Commands
  ' Used to insert a link helper between two objects (generally two pipe anchor points)

  <CommandMethod("PipConFea")> Public Shared Sub PipConFea() 'Perform Command
    ' Pipe commands check LicFlags.Always.
    If SysLicValidate(LicFlags.Always) Then
      PipCmdUtils.Connect()
    End If
  End Sub

  ' Pipe Framework Network Commands

  <CommandMethod("PipNetCnv")> Public Shared Sub PipNetCnv() 'Opens dialog
    If SysLicValidate(LicFlags.Always) Then
      ' PipNetCnv uses the same gate, with the If block closed on the same line after a colon.
      ShowModalDialog(New NetConvGeom) : End If
  End Sub

  <CommandMethod("PipNetImp")> Public Shared Sub PipNetImp() 'Perform Command
    If SysLicValidate(LicFlags.Always) Then
      NetCmdUtils.Import()
    End If
  End Sub

  ' Pipe Framework Segment Commands

  <CommandMethod("PipQuiEdt")> Public Shared Sub PipQuiEdt()
    If SysLicValidate(LicFlags.Always) Then
      PipCmdUtils.QuickEdit()
    End If
  End Sub

  <CommandMethod("PipSegPrp")> Public Shared Sub PipSegPrp()
    If SysLicValidate(LicFlags.Always) Then
      PipCmdUtils.SegmentProps()
    End If
  End Sub

  <CommandMethod("PipSetRef")> Public Shared Sub PipSetRef() 'Open the reference marker dialog
    If SysLicValidate(LicFlags.Always) Then
      ShowModalDialog(New PipSetReference)
    End If
  End Sub

  <CommandMethod("PipStrRen")> Public Shared Sub PipStrRen()
    If SysLicValidate(LicFlags.Always) Then StrCmdUtils.Rename()
  End Sub

  ' Points Pump Library Commands ======================================================== '

  ' Point Pump Menu Toggles

  <CommandMethod("HPP", CommandFlags.Transparent)> Public Shared Sub PointPump()
    ' HPP toggles hover point mode. It flips AppHovPnt, turns the editor's forced pick on or off
    ' to match, and clears AppLstOid on each toggle.
    If SysLicValidate(LicFlags.Zoom) Then
      AppLstOid = Nothing
      If Not AppHovPnt Then
        ActEdt.TurnForcedPickOn()
        AppHovPnt = True
      Else
        ActEdt.TurnForcedPickOff()
        AppHovPnt = False
      End If
      ' The echo reports the new state by choosing one of two strings with IIf on AppHovPnt.
      EchoString(ActEdt, vbCr & "DS> Hover Point Pump ... " &
                 IIf(AppHovPnt, "Enabled.", "Disabled"), True)
    End If
  End Sub

  ' Point Define/Create

  <CommandMethod("PntLeaCmd")> Public Shared Sub PntLeaCmd()
    ' Point commands check LicFlags.Zoom, except PntLeaCmd, PntNamNum and PntDwgImp, which check
    ' LicFlags.Always.
    If SysLicValidate(LicFlags.Always) Then
      PntCmdUtils.Leaders()
    End If
  End Sub

  <CommandMethod("PntNamNum")> Public Shared Sub PntNamNum()
    If SysLicValidate(LicFlags.Always) Then
      PntCmdUtils.NameNumber()
    End If
  End Sub
  <CommandMethod("PntDwgImp")> Public Shared Sub PntDwgImp()
    If SysLicValidate(LicFlags.Always) Then
      ShowModalDialog(New PntDwgImport)
    End If
  End Sub

  <CommandMethod("PntAddCen")> Public Shared Sub PntAddCen()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.Centroids()
    End If
  End Sub

  <CommandMethod("PntAddDif")> Public Shared Sub PntAddDif()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntAddDiff)
    End If
  End Sub
  <CommandMethod("PntAddGrd")> Public Shared Sub PntAddGrd()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntAddGrid)
    End If
  End Sub

  <CommandMethod("PntAddInt")> Public Shared Sub PntAddInt()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.Interp()
    End If
  End Sub

  <CommandMethod("PntAddLin")> Public Shared Sub PntAddLin()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.OnLine()
    End If
  End Sub

  <CommandMethod("PntAddOfs")> Public Shared Sub PntAddOfs()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.Offset()
    End If
  End Sub

  <CommandMethod("PntAddObj")> Public Shared Sub PntAddObj()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntAddObjects)
    End If
  End Sub

  <CommandMethod("PntAddRad")> Public Shared Sub PntAddRad()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntAddRadial)
    End If
  End Sub

  <CommandMethod("PntAddSlp")> Public Shared Sub PntAddSlp()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.OnSlope()
    End If
  End Sub

  <CommandMethod("PntAddSng")> Public Shared Sub PntAddSng()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntAddDialog)
    End If
  End Sub

  <CommandMethod("PntAddTrv")> Public Shared Sub PntAddTrv()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntAddTraverse)
    End If
  End Sub

  ' Point Draw/Create
  <CommandMethod("PntCogBlk")> Public Shared Sub PntCogBlk()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntCogoBlock)
    End If
  End Sub

  <CommandMethod("PntCnvBlk")> Public Shared Sub PntCnvBlk()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntConvBlock)
    End If
  End Sub

  <CommandMethod("PntCnvExp")> Public Shared Sub PntCnvExp()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.ConvertExplode()
    End If
  End Sub

  <CommandMethod("PntCnvLea")> Public Shared Sub PntCnvLea()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.ConvertLeaders()
    End If
  End Sub

  <CommandMethod("PntCnvNod")> Public Shared Sub PntCnvNod()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.ConvertNodes()
    End If
  End Sub

  <CommandMethod("PntCnvTxt")> Public Shared Sub PntCnvTxt()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntConvText)
    End If
  End Sub

  <CommandMethod("PntDrwLin")> Public Shared Sub PntDrwLin()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.DrawLinear()
    End If
  End Sub

  <CommandMethod("PntDrwAut")> Public Shared Sub PntDrwAut()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntAutoDraw)
    End If
  End Sub

  ' Point Editing

  <CommandMethod("PntEdtAvg")> Public Shared Sub PntEdtAvg()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.Average()
    End If
  End Sub

  <CommandMethod("PntEdtClu")> Public Shared Sub PntEdtClu()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntEditClusters)
    End If
  End Sub

  <CommandMethod("PntEdtDup")> Public Shared Sub PntEdtDup()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.Duplicates()
    End If
  End Sub
  <CommandMethod("PntEdtElv")> Public Shared Sub PntEdtElv()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.Elevation()
    End If
  End Sub
  <CommandMethod("PntEdtRen")> Public Shared Sub PntEdtRen()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.Renumber()
    End If
  End Sub
  <CommandMethod("PntEdtRot")> Public Shared Sub PntEdtRot()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.Rotate()
    End If
  End Sub

  <CommandMethod("PntEdtScl")> Public Shared Sub PntEdtScl()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.Scale()
    End If
  End Sub

  <CommandMethod("PntEdtSnp")> Public Shared Sub PntEdtSnp()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.Snap()
    End If
  End Sub
  <CommandMethod("PntEdtTrn")> Public Shared Sub PntEdtTrn()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntEditTransform)
    End If
  End Sub
  <CommandMethod("PntEdtSpr")> Public Shared Sub PntEdtSpr()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntEditSpread)
    End If
  End Sub

  ' Point File Commands

  <CommandMethod("PntFilCmb")> Public Shared Sub PntFilCmb()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntFileCombine)
    End If
  End Sub

  <CommandMethod("PntFilCmp")> Public Shared Sub PntFilCmp()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntFileCompare)
    End If
  End Sub

  <CommandMethod("PntFilCnv")> Public Shared Sub PntFilCnv()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntFileConvert)
    End If
  End Sub
  <CommandMethod("PntFilExp")> Public Shared Sub PntFilExp()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntFileExport)
    End If
  End Sub
  <CommandMethod("PntFilHar")> Public Shared Sub PntFilHar()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntFileHarvest)
    End If
  End Sub
  <CommandMethod("PntFilImp")> Public Shared Sub PntFilImp()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntFileImport)
    End If
  End Sub
  <CommandMethod("PntFilTxt")> Public Shared Sub PntFilTxt()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntFileText)
    End If
  End Sub
  <CommandMethod("PntFilVue")> Public Shared Sub PntFilVue()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntFileView)
    End If
  End Sub

  <CommandMethod("PntGrpCmd")> Public Shared Sub PntGrpCmd()
    If SysLicValidate(LicFlags.Zoom) Then PntCmdUtils.GroupCommands()
  End Sub
  <CommandMethod("PntGrpMgr")> Public Shared Sub PntGrpMgr()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntGroupMgr)
    End If
  End Sub

  <CommandMethod("PntInqCmp")> Public Shared Sub PntInqCmp()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntInqCompare)
    End If
  End Sub
  <CommandMethod("PntInqHyp")> Public Shared Sub PntInqHyp()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.HyperLink()
    End If
  End Sub


  <CommandMethod("PntInqInv")> Public Shared Sub PntInqInv() 'perform inverse
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.Inverse()
    End If
  End Sub
  <CommandMethod("PntInqLst")> Public Shared Sub PntInqLst() ' perform point listing command
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.List()
    End If
  End Sub


  <CommandMethod("PntInqRep")> Public Shared Sub PntInqRep() 'Open the inquire dialog
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntInqReport)
    End If
  End Sub
  <CommandMethod("PntInqSel")> Public Shared Sub PntInqSel()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.Selects()
    End If
  End Sub

  <CommandMethod("PntInqSta")> Public Shared Sub PntInqSta()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.Status()
    End If
  End Sub

  <CommandMethod("PntInqStk")> Public Shared Sub PntInqStk()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntInqStakeout)
    End If
  End Sub
  <CommandMethod("PntInqZom")> Public Shared Sub PntInqZom()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.ZoomTo()
    End If
  End Sub

  <CommandMethod("PntIntBrg")> Public Shared Sub PntIntBrg()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.IsectBrgBrg()
    End If
  End Sub
  <CommandMethod("PntIntBrd")> Public Shared Sub PntIntBrd()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.IsectBrgDis()
    End If
  End Sub
  <CommandMethod("PntIntDis")> Public Shared Sub PntIntDis()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.IsectDisDis()
    End If
  End Sub
  <CommandMethod("PntIntPts")> Public Shared Sub PntIntPts()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.Isect4Points()
    End If
  End Sub
  <CommandMethod("PntLabNea")> Public Shared Sub PntLabNea()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.LabelNear()
    End If
  End Sub
  <CommandMethod("PntDesKey")> Public Shared Sub PntDesKey()
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntDescKeys)
    End If
  End Sub
  <CommandMethod("PntDrwWrp")> Public Shared Sub PntDrwWrp()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.Shrink()
    End If
  End Sub
  <CommandMethod("PntRemSvy")> Public Shared Sub PntRemSvy()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.UnlockSurvey()
    End If
  End Sub
  <CommandMethod("PntSetNxt")> Public Shared Sub PntSetNxt()
    If SysLicValidate(LicFlags.Zoom) Then
      PntCmdUtils.SetNext()
    End If
  End Sub
  <CommandMethod("PntShpRed")> Public Shared Sub PntShpRed() 'Open the shapefile reader dialog
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntShapeRead)
    End If
  End Sub
  <CommandMethod("PntShpWrt")> Public Shared Sub PntShpWrt() 'Open the shapefile writer dialog
    If SysLicValidate(LicFlags.Zoom) Then
      ShowModalDialog(New PntShapeWrite)
    End If
  End Sub

  ' Plan Library Commands =========================================================== '

  <CommandMethod("PlcDelInt")> Public Shared Sub PlcDelInt() 'Open delete intervals dialog
    ' Plan commands check LicFlags.NumShot.
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New PlcIntermediate)
    End If
  End Sub

  <CommandMethod("PlcEdtElv")> Public Shared Sub PlcEdtElv() 'Launch Elevation Editor
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New PlcElevEdit)
    End If
  End Sub
  <CommandMethod("PlcGrpCmd")> Public Shared Sub PlcGrpCmd()
    If SysLicValidate(LicFlags.NumShot) Then PlcCmdUtils.ContourGroup()
  End Sub
  <CommandMethod("PlcLayInd")> Public Shared Sub PlcLayInd()
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New PlcIndexLayer)
    End If
  End Sub

  <CommandMethod("PlcLabElv")> Public Shared Sub PlcLabElv()
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New PlcElevLabel)
    End If
  End Sub

  <CommandMethod("PlcSetElv")> Public Shared Sub PlcSetElv() ' Set elevations
    If SysLicValidate(LicFlags.NumShot) Then PlcCmdUtils.SetElevations()
  End Sub

  <CommandMethod("PlcShpRed")> Public Shared Sub PlcShpRed()
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New PlcShapeRead)
    End If
  End Sub
  <CommandMethod("PlcVolCal")> Public Shared Sub PlcVolCal() 'Open the volumes dialog
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New PlcVolumes)
    End If
  End Sub

  ' Profile Library Commands ============================================================ '

  <CommandMethod("ProExpFil")> Public Shared Sub ProExpFil()
    ' Profile commands check LicFlags.Profile.
    If SysLicValidate(LicFlags.Profile) Then ProCmdUtils.ExportFile()
  End Sub

  <CommandMethod("ProGenCmd")> Public Shared Sub ProGenCmd()
    If SysLicValidate(LicFlags.Profile) Then ProCmdUtils.GenCommands()
  End Sub

  <CommandMethod("ProStaElv")> Public Shared Sub ProStaElv()
    If SysLicValidate(LicFlags.Profile) Then
      ShowModalDialog(New ProStaElevData)
    End If
  End Sub

  ' Project Library Commands ============================================================= '

  <CommandMethod("AC", CommandFlags.Transparent)>
  Public Shared Sub PrjAltEnt() 'Open the alternate point entry dialog
    ' AC is transparent so alternate coordinates can be entered while another command waits for a
    ' point, and it needs an assigned drawing system.
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        PrjCmdUtils.AltCrdEntry()
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub

  ''' <summary>
  ''' LGP is transparent, so it can answer a point prompt of another command with the last GPS
  ''' position.
  ''' </summary>
  <CommandMethod("LGP", CommandFlags.Transparent)>
    Public Shared Sub PrjGpsPos() ' 2013-09-11
        ' Do not allow if AppLstGps is reset to the ORIGIN initialized value
        If SysLicValidate(LicFlags.NumShot) AndAlso SupExtPoint3d.IsValid(AppLstGps) Then
            ' The coordinates are written with the invariant culture so the decimal separator is a
            ' period whatever the locale. For example, (1.5, 2, 0) becomes "1.5,2,0" plus a
            ' carriage return that submits it to the waiting prompt.
            Dim PtsXyz As String = AppLstGps.X.ToString(Globalization.CultureInfo.InvariantCulture) & ","c & AppLstGps.Y.ToString(Globalization.CultureInfo.InvariantCulture) & ","c & AppLstGps.Z.ToString(Globalization.CultureInfo.InvariantCulture) & vbCr
            SendCommand(ActEdt, PtsXyz, False, True, True)
        End If
    End Sub

  <CommandMethod("PrjAltGrd")> Public Shared Sub PrjAltGrd()
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        ShowModalDialog(New PrjAltGrid)
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub
  <CommandMethod("PrjAltUdp")> Public Shared Sub PrjAltUdp()
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        PrjCmdUtils.AltPointUdp()
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub
  <CommandMethod("PrjAltLbl")> Public Shared Sub PrjAltLbl()
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        PrjCmdUtils.AltLabels()
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub

  <CommandMethod("PrjAltLst")> Public Shared Sub PrjAltLst() 'Open the alternate list dialog
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        ShowModalDialog(New PrjAltList)
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub

  <CommandMethod("PrjAltSys")> Public Shared Sub PrjAltSys()
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        ShowModalDialog(New PrjAltSysSet)
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub
  <CommandMethod("PrjBlkPlc")> Public Shared Sub PrjBlkPlc() 'Open the block placement dialog
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        ShowModalDialog(New PrjBlkPlace)
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub

  <CommandMethod("PrjCnvLlc")> Public Shared Sub PrjCnvLlc()
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New PrjCnvLatLon)
    End If
  End Sub
  <CommandMethod("PrjCrdEnt")> Public Shared Sub PrjCrdEnt()
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New PrjCoordEntry)
    End If
  End Sub
  <CommandMethod("PrjCurTrk")> Public Shared Sub PrjCurTrk()
    If SysLicValidate(LicFlags.NumShot) Then
      ' Public singleton palette; once created, other classes can reach it through CurTrk.
      If CurTrk Is Nothing Then ' 2012-02-26 - Make Singleton
        CurTrk = New PaletteSet("PrjCurTrk", New Guid("1CE6A13F-A2E3-473F-BEAC-980A4BB56CE6"))
        Dim TrkCon As New PrjCursorTrack
        CurTrk.Add("PrjCurTrk", TrkCon)
        CurTrk.MinimumSize = New Size(250, 100)
      End If
      CurTrk.Visible = True
    End If
  End Sub
  ' 2014-08-29 - New command to import drawing CogoPoints
  <CommandMethod("PrjDwgHar")> Public Shared Sub PrjDwgHar()
    ' Drawing point harvest checks LicFlags.Always rather than NumShot.
    If SysLicValidate(LicFlags.Always) Then
      ShowModalDialog(New PrjDwgHarvest)
    End If
  End Sub
  <CommandMethod("PrjExtOpt")> Public Shared Sub PrjExtOpt()
    If SysLicValidate(LicFlags.NumShot) Then
      ' 2014-10-02 System Dependency Removed
      PrjCmdUtils.SetExternalDwgs()
    End If
  End Sub
  <CommandMethod("PrjDwgSys")> Public Shared Sub PrjDwgSys()
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New PrjDwgSysSet)
    End If
  End Sub
  <CommandMethod("PrjExlPrc")> Public Shared Sub PrjExlPrc()
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        ShowModalDialog(New PrjExcelParse)
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub

  <CommandMethod("PrjFndSys")> Public Shared Sub PrjFndSys() 'Open the find system dialog
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New PrjFindSystem)
    End If
  End Sub
  <CommandMethod("PrjGeoCod")> Public Shared Sub PrjGeoCod()
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        PrjCmdUtils.GeoCoding()
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub
  <CommandMethod("PrjGeoInv")> Public Shared Sub PrjGeoInv()
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        PrjCmdUtils.GeoInverse()
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub
  <CommandMethod("PrjGnsQue")> Public Shared Sub PrjGnsQue()
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        ShowModalDialog(New PrjGnisQuery)
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub
  <CommandMethod("PrjGooMap")> Public Shared Sub PrjGooMap()
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        PrjCmdUtils.GooMapCmds()
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub

  <CommandMethod("PrjMrkCmd")> Public Shared Sub PrjMrkCmd()
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        PrjCmdUtils.GeoMrkCmds()
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub

  <CommandMethod("PrjGpsTrk")> Public Shared Sub PrjGpsTrk()
    If SysLicValidate(LicFlags.NumShot) Then
      If GpsTrk Is Nothing Then ' 2012-02-26 - Make Singleton
        GpsTrk = New PaletteSet("PrjGpsTrk", New Guid("02C4A2DA-CAF9-4DA2-82FC-CD714B2765A5"))
        Dim GpsCon As New PrjGpsTrack
        GpsTrk.Add("PrjGpsTrk", GpsCon)
        GpsTrk.MinimumSize = New Size(210, 100)
        ' KeepFocus is set on this palette, while PrjCurTrk leaves it at its default.
        GpsTrk.KeepFocus = True
      End If
      GpsTrk.Visible = True
    End If
  End Sub

  <CommandMethod("PrjGtfExp")> Public Shared Sub PrjGtfExp()
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        PrjCmdUtils.GtfsExport()
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub

  <CommandMethod("PrjGtfImp")> Public Shared Sub PrjGtfImp()
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        PrjCmdUtils.GtfsImport()
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub

  <CommandMethod("PrjObjTrn")> Public Shared Sub PrjObjTrn() 'Open the coordinate transform dialog
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New PrjObjectTran)
    End If
  End Sub

  <CommandMethod("PrjOsmVue")> Public Shared Sub PrjOsmVue()
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        PrjCmdUtils.OsmSetView()
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub

  <CommandMethod("PrjOsmImp")> Public Shared Sub PrjOsmImp()
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        PrjCmdUtils.OsmGetData()
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub
  <CommandMethod("PrjSlpTil")> Public Shared Sub PrjSlpTil()
    If SysLicValidate(LicFlags.NumShot) Then
      If Project.SystemAssigned() Then
        PrjCmdUtils.SlippyTiles()
      Else
        EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
      End If
    End If
  End Sub
  <CommandMethod("PrjXmlFil")> Public Shared Sub PrjXmlFil()
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New PrjLandXmlFile)
    End If
  End Sub
    ' Section Library Commands ============================================================ '

  ' Phase 6 Update
    <CommandMethod("SecAutLbl")> Public Shared Sub SecAutLbl() 'Open the section label view
        ' Section commands check LicFlags.Profile.
        If SysLicValidate(LicFlags.Profile) Then
            ShowModalDialog(New SecAutoLabel)
        End If
    End Sub

  <CommandMethod("SecHecExp")> Public Shared Sub SecHecExp()
    If SysLicValidate(LicFlags.Profile) Then SecCmdUtils.HecRasExport()
  End Sub

  <CommandMethod("SecHecImp")> Public Shared Sub SecHecImp()
    If SysLicValidate(LicFlags.Profile) Then SecCmdUtils.HecRasImport()
  End Sub

  <CommandMethod("SecSmpExt")> Public Shared Sub SecSmpExt() 'Perform Command
    If SysLicValidate(LicFlags.Profile) Then SecCmdUtils.SampleExtend()
  End Sub

  <CommandMethod("SecSmpExp")> Public Shared Sub SecSmpExp() 'perform export sample line command
    If SysLicValidate(LicFlags.Profile) Then SecCmdUtils.SampleExport()
  End Sub
  <CommandMethod("SecSmpLid")> Public Shared Sub SecSmpLid()
    If SysLicValidate(LicFlags.Profile) Then
      ShowModalDialog(New SecSampleLidar)
    End If
  End Sub
  <CommandMethod("SecSmpRen")> Public Shared Sub SecSmpRen()
    If SysLicValidate(LicFlags.Profile) Then SecCmdUtils.SampleRename()
  End Sub
  <CommandMethod("SecVueSel")> Public Shared Sub SecVueSel()
    If SysLicValidate(LicFlags.Profile) Then
      If SelVue Is Nothing Then ' 2012-02-26 - Make Singleton
        SelVue = New PaletteSet("SecVueSel", New Guid("6B94FC73-5E7F-46B4-9F99-32EFB38F7BD6"))
        Dim VueCon As New SecViewSelect
        SelVue.Add("SelVueSel", VueCon)
        SelVue.MinimumSize = New Size(310, 120)
      End If
      SelVue.Visible = True
    End If
  End Sub
  <CommandMethod("SecVueSiz")> Public Shared Sub SecVueSiz()
    If SysLicValidate(LicFlags.Profile) Then SecCmdUtils.ViewResize()
  End Sub

  ' Surface Library Commands ============================================================ '

  <CommandMethod("SurCatRep")> Public Shared Sub SurCatRep() 'perform catchment report
    ' Surface commands use LicFlags.Always or LicFlags.Surface, chosen per command.
    If SysLicValidate(LicFlags.Always) Then
      ShowModalDialog(New SurCatchReport)
    End If
  End Sub

  <CommandMethod("SurCnvSec")> Public Shared Sub SurCnvSec()
    If SysLicValidate(LicFlags.Surface) Then SurCmdUtils.SectToPlan()
  End Sub

  <CommandMethod("SurConLab")> Public Shared Sub SurConLab()
    If SysLicValidate(LicFlags.Surface) Then SurCmdUtils.ContourLabels()
  End Sub

  <CommandMethod("SurCnvTyp")> Public Shared Sub SurCnvTyp()
    If SysLicValidate(LicFlags.Always) Then SurCmdUtils.Convert()
  End Sub

  <CommandMethod("SurDelPts")> Public Shared Sub SurDelPts()
    If SysLicValidate(LicFlags.Always) Then SurCmdUtils.DeletePoints()
  End Sub

  <CommandMethod("SurDrwBnd")> Public Shared Sub SurDrwBnd()
    If SysLicValidate(LicFlags.Always) Then SurCmdUtils.DrawBoundary()
  End Sub

  <CommandMethod("SurDrwMes")> Public Shared Sub SurDrwMes()
    If SysLicValidate(LicFlags.Always) Then SurCmdUtils.DrawMesh()
  End Sub

  <CommandMethod("SurEdgPrc")> Public Shared Sub SurEdgPrc()
    If SysLicValidate(LicFlags.Always) Then SurCmdUtils.EdgeProcess()
  End Sub

  <CommandMethod("SurElvLab")> Public Shared Sub SurElvLab()
    If SysLicValidate(LicFlags.Always) Then SurCmdUtils.ElevLabels()
  End Sub
  <CommandMethod("SurExpPts")> Public Shared Sub SurExpPts()
    If SysLicValidate(LicFlags.Surface) Then SurCmdUtils.ExportPts()
  End Sub
  <CommandMethod("SurExtObj")> Public Shared Sub SurExtObj()
    If SysLicValidate(LicFlags.Always) Then ShowModalDialog(New SurExtractObjs)
  End Sub
  <CommandMethod("SurFacCmd")> Public Shared Sub SurFacCmd()
    If SysLicValidate(LicFlags.Surface) Then SurCmdUtils.FaceCmds()
  End Sub

  <CommandMethod("SurFilCvt")> Public Shared Sub SurFilCvt()
    If SysLicValidate(LicFlags.Surface) Then
      ShowModalDialog(New SurConvert)
    End If
  End Sub
  <CommandMethod("SurFilExp")> Public Shared Sub SurFilExp()
    If SysLicValidate(LicFlags.Always) Then ShowModalDialog(New SurFileExport)
  End Sub
  <CommandMethod("SurFilImp")> Public Shared Sub SurFilImp()
    If SysLicValidate(LicFlags.Always) Then SurCmdUtils.Import()
  End Sub
  <CommandMethod("SurFilRev")> Public Shared Sub SurFilRev()
    If SysLicValidate(LicFlags.Surface) Then ShowModalDialog(New SurReview)
  End Sub

  <CommandMethod("SurGrdEdt")> Public Shared Sub SurGrdEdt()
    If SysLicValidate(LicFlags.Surface) Then ShowModalDialog(New SurGridEdit)
  End Sub

  <CommandMethod("SurGrdPth")> Public Shared Sub SurGrdPth()
    If SysLicValidate(LicFlags.Surface) Then ShowModalDialog(New SurGradePath)
  End Sub

  <CommandMethod("SurGrdRec")> Public Shared Sub SurGrdRec()
    If SysLicValidate(LicFlags.Surface) Then ShowModalDialog(New SurGridRecon)
  End Sub

  <CommandMethod("SurGrdVec")> Public Shared Sub SurGrdVec()
    If SysLicValidate(LicFlags.Surface) Then ShowModalDialog(New SurGradeVecs)
  End Sub
  <CommandMethod("SurIncVol")> Public Shared Sub SurIncVol()
    If SysLicValidate(LicFlags.Always) Then ShowModalDialog(New SurVolumeIncr)
  End Sub

  ' Surface Lidar commands
  <CommandMethod("SurLidCom")> Public Shared Sub SurLidCom()
    ' Lidar commands check LicFlags.Surface, and SurLidGnd also needs an assigned drawing system.
    If SysLicValidate(LicFlags.Surface) Then
      SurLidarUtils.CombineFiles()
    End If
  End Sub
  <CommandMethod("SurLidCnv")> Public Shared Sub SurLidCnv()
    If SysLicValidate(LicFlags.Surface) Then
      SurLidarUtils.ConvertFiles()
    End If
  End Sub
  <CommandMethod("SurLidCol")> Public Shared Sub SurLidCol()
    If SysLicValidate(LicFlags.Surface) Then
      SurLidarUtils.ColorByImage()
    End If
  End Sub

  <CommandMethod("SurLidCrp")> Public Shared Sub SurLidCrp()
        If SysLicValidate(LicFlags.Surface) Then
            SurLidarUtils.CropBoundary()
        End If
    End Sub
    <CommandMethod("SurLidEdt")> Public Shared Sub SurLidEdt()
        If SysLicValidate(LicFlags.Surface) Then
            ' CurLidEdt is public, so other code can reach the lidar editor palette once this
            ' command has created it.
            If CurLidEdt Is Nothing Then ' 2012-02-26 - Make Singleton
                CurLidEdt = New PaletteSet("SurLidEdt", New Guid("A515518E-6847-4603-9422-6DA10870940E"))
                Dim EdtCon As New SurLidarEdit
                CurLidEdt.Add("SurLidEdt", EdtCon)
                CurLidEdt.MinimumSize = New Size(200, 250)
            End If
            CurLidEdt.Visible = True
        End If
    End Sub

  <CommandMethod("SurLidExt")> Public Shared Sub SurLidExt()
    If SysLicValidate(LicFlags.Surface) Then
      SurLidarUtils.ExtractOpts()
    End If
  End Sub
  <CommandMethod("SurLidGnd")> Public Shared Sub SurLidGnd()
    If SysLicValidate(LicFlags.Surface) Then
            If Project.SystemAssigned() Then
                SurLidarUtils.ClassGround()
            Else
                EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
            End If
        End If
    End Sub

  <CommandMethod("SurLidLst")> Public Shared Sub SurLidLst()
    If SysLicValidate(LicFlags.Surface) Then
      SurLidarUtils.ListReport()
    End If
  End Sub
  <CommandMethod("SurLidMak")> Public Shared Sub SurLidMak()
    If SysLicValidate(LicFlags.Surface) Then
      SurLidarUtils.DrawingMake()
    End If
  End Sub
  <CommandMethod("SurLidPad")> Public Shared Sub SurLidPad()
    If SysLicValidate(LicFlags.Surface) Then
      SurLidarUtils.BuildingPads()
    End If
  End Sub
  <CommandMethod("SurLidPlt")> Public Shared Sub SurLidPlt()
    If SysLicValidate(LicFlags.Surface) Then
      SurLidarUtils.PlotPoints()
    End If
  End Sub
  <CommandMethod("SurLidPrj")> Public Shared Sub SurLidPrj()
    If SysLicValidate(LicFlags.Surface) Then
      SurLidarUtils.ProjectTo()
    End If
  End Sub

  <CommandMethod("SurLidRot")> Public Shared Sub SurLidRot()
    If SysLicValidate(LicFlags.Surface) Then
      SurLidarUtils.Rotate()
    End If
  End Sub
  <CommandMethod("SurLidScl")> Public Shared Sub SurLidScl()
    If SysLicValidate(LicFlags.Surface) Then
      SurLidarUtils.Scale()
    End If
  End Sub
  <CommandMethod("SurLidSpl")> Public Shared Sub SurLidSpl()
    If SysLicValidate(LicFlags.Surface) Then
      SurLidarUtils.SplitFile()
    End If
  End Sub
  <CommandMethod("SurLidTil")> Public Shared Sub SurLidTil()
    If SysLicValidate(LicFlags.Surface) Then
      SurLidarUtils.DrawTiles()
    End If
  End Sub

  <CommandMethod("SurManDia")> Public Shared Sub SurManDia() 'Open the surface manager dialog
    If SysLicValidate(LicFlags.Surface) Then ShowModalDialog(New SurManager)
  End Sub

  <CommandMethod("SurMasPts")> Public Shared Sub SurMasPts()
    If SysLicValidate(LicFlags.Surface) Then
      ShowModalDialog(New SurMassPoints)
    End If
  End Sub

  <CommandMethod("SurMulPrc")> Public Shared Sub SurMulPrc()
    If SysLicValidate(LicFlags.Surface) Then ShowModalDialog(New SurMultiProc)
  End Sub

  <CommandMethod("SurMulCmd")> Public Shared Sub SurMulCmd()
    If SysLicValidate(LicFlags.Always) Then SurCmdUtils.MultiCommands()
  End Sub

  <CommandMethod("SurMulDem")> Public Shared Sub SurMulDem()
    If SysLicValidate(LicFlags.Always) Then SurCmdUtils.MultiDEM()
  End Sub

  <CommandMethod("SurPadDes")> Public Shared Sub SurPadDes()
    If SysLicValidate(LicFlags.Surface) Then ShowModalDialog(New SurPadDesign)
  End Sub

  <CommandMethod("SurPthAud")> Public Shared Sub SurPthAud() 'perform path audit command
    If SysLicValidate(LicFlags.Always) Then SurCmdUtils.PathAudit()
  End Sub

  <CommandMethod("SurPndDes")> Public Shared Sub SurPndDes()
    If SysLicValidate(LicFlags.Always) Then
      ShowModalDialog(New SurPondDesign)
    End If
  End Sub
  <CommandMethod("SurPndSpl")> Public Shared Sub SurPndSpl()
    If SysLicValidate(LicFlags.Surface) Then SurCmdUtils.SpillPoint()
  End Sub
  <CommandMethod("SurPntEdt")> Public Shared Sub SurPntEdt()
    If SysLicValidate(LicFlags.Surface) Then SurCmdUtils.PointEdit()
  End Sub
  <CommandMethod("SurPltAll")> Public Shared Sub SurPltAll()
    If SysLicValidate(LicFlags.Surface) Then ShowModalDialog(New SurPlotAll)
  End Sub
  <CommandMethod("SurQuiMak")> Public Shared Sub SurQuiMak()
    If SysLicValidate(LicFlags.Always) Then SurCmdUtils.QuickMake()
  End Sub
  <CommandMethod("SurShoSta")> Public Shared Sub SurShoSta()
    If SysLicValidate(LicFlags.Always) Then SurCmdUtils.ShowStats()
  End Sub
  <CommandMethod("SurShpRed")> Public Shared Sub SurShpRed()
    If SysLicValidate(LicFlags.Surface) Then ShowModalDialog(New SurShapeRead)
  End Sub
  <CommandMethod("SurSlpLab")> Public Shared Sub SurSlpLab()
    If SysLicValidate(LicFlags.Always) Then SurCmdUtils.SlopeLabels()
  End Sub
  <CommandMethod("SurSolMak")> Public Shared Sub SurSolMak()
    If SysLicValidate(LicFlags.Surface) Then ShowModalDialog(New SurMakeSolid)
  End Sub
  <CommandMethod("SurSolSpl")> Public Shared Sub SurSolSpl()
    If SysLicValidate(LicFlags.Always) Then SurCmdUtils.SplitSolid()
  End Sub
  <CommandMethod("SurStyVis")> Public Shared Sub SurStyVis()
    If SysLicValidate(LicFlags.Always) Then SurCmdUtils.Visibility()
  End Sub

  <CommandMethod("SurTrmBnd")> Public Shared Sub SurTrmBnd()
    If SysLicValidate(LicFlags.Always) Then SurCmdUtils.TrimBounds()
  End Sub
  <CommandMethod("SurTinGrd")> Public Shared Sub SurTinGrd()
    If SysLicValidate(LicFlags.Surface) Then SurCmdUtils.TinToGrid()
  End Sub
  <CommandMethod("SurTinRec")> Public Shared Sub SurTinRec()
    If SysLicValidate(LicFlags.Surface) Then ShowModalDialog(New SurTinRecon)
  End Sub
  <CommandMethod("SurTplDes")> Public Shared Sub SurTplDes()
    If SysLicValidate(LicFlags.Surface) Then ShowModalDialog(New SurTplDesign)
  End Sub
  <CommandMethod("SurVolCal")> Public Shared Sub SurVolCal()
    If SysLicValidate(LicFlags.Surface) Then
      ShowModalDialog(New SurVolumes)
    End If
  End Sub
  <CommandMethod("SurWebElv")> Public Shared Sub SurWebElv()
    If SysLicValidate(LicFlags.Surface) Then
            If Project.SystemAssigned() Then
                ShowModalDialog(New SurWebElev)
            Else
                EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
            End If
        End If
    End Sub
     '2013-10-23 - Add name replace to Geospatial
    <CommandMethod("CivNamRep")> Public Shared Sub CivObjRep() 'Open the object replace dialog
        If SysLicValidate(LicFlags.Always) Then
            ShowModalDialog(New CivObjReplace)
        End If
    End Sub

    ' 2013-07-24 - Add EPA SWMM commands
    <CommandMethod("EpaSwmImp")> Public Shared Sub EpaSwmImp()
        ' The commands from EpaSwmImp to EpaSwmSur check LicFlags.NumShot.
        If SysLicValidate(LicFlags.NumShot) Then
            ShowModalDialog(New EpaSwmmImport)
        End If
    End Sub
    <CommandMethod("EpaSwmMak")> Public Shared Sub EpaSwmMak()
        If SysLicValidate(LicFlags.NumShot) Then EpaSwmmCmdUtils.MakeInput()
    End Sub
    <CommandMethod("EpaSwmSur")> Public Shared Sub EpaSwmSur()
        If SysLicValidate(LicFlags.NumShot) Then
            ShowModalDialog(New EpaSwmmSurface)
        End If
    End Sub


    <CommandMethod("CrvCalDia")> Public Shared Sub CrvCalDia()
    ' Curve commands check LicFlags.NumShot.
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New CrvCalcDia)
    End If
  End Sub

  <CommandMethod("CrvDrwTan")> Public Shared Sub CrvDrwTan()
    If SysLicValidate(LicFlags.NumShot) Then CrvCmdUtils.DrawTangent()
  End Sub

  <CommandMethod("CrvGenCom")> Public Shared Sub CrvGenCom()
    If SysLicValidate(LicFlags.NumShot) Then CrvCmdUtils.Complement()
  End Sub

  <CommandMethod("CrvQuiFit")> Public Shared Sub CrvQuiFit()
    If SysLicValidate(LicFlags.NumShot) Then CrvCmdUtils.QuickFit()
  End Sub

  <CommandMethod("CrvGenDrl")> Public Shared Sub CrvGenDrl()
    If SysLicValidate(LicFlags.NumShot) Then CrvCmdUtils.DirRadLen()
  End Sub
  <CommandMethod("CrvGenPpp")> Public Shared Sub CrvGenPpp()
    If SysLicValidate(LicFlags.NumShot) Then CrvCmdUtils.PntPntPnt()
  End Sub
  <CommandMethod("CrvGenRdd")> Public Shared Sub CrvGenRdd()
    If SysLicValidate(LicFlags.NumShot) Then CrvCmdUtils.RadDirDir()
  End Sub
  <CommandMethod("CrvGenRpp")> Public Shared Sub CrvGenRpp()
    If SysLicValidate(LicFlags.NumShot) Then CrvCmdUtils.RadPntPnt()
  End Sub

  <CommandMethod("CrvGenPtt")> Public Shared Sub CrvGenPtt()
    If SysLicValidate(LicFlags.NumShot) Then CrvCmdUtils.PntTanTan()
  End Sub

  ' 2014-08-25 - Added command "ImpMulFil"
  <CommandMethod("ImpMulFil")> Public Shared Sub ImpMulFil()
    If SysLicValidate(LicFlags.Always) Then GenCmdUtils.ImportFiles()
  End Sub

  <CommandMethod("MapFilExp")> Public Shared Sub MapFilExp()
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New MapExport)
    End If
  End Sub
  <CommandMethod("MapFilExt")> Public Shared Sub MapFilExt()
    If SysLicValidate(LicFlags.NumShot) Then GenCmdUtils.FileExtents()
  End Sub
  <CommandMethod("MapFilGdb")> Public Shared Sub MapFilGdb()
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New MapFileGdb)
    End If
  End Sub
  <CommandMethod("MapFilImp")> Public Shared Sub MapFilImp()
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New MapImport)
    End If
  End Sub
  <CommandMethod("MapFilPub")> Public Shared Sub MapFilPub()
    If SysLicValidate(LicFlags.NumShot) Then
      ' Publishing needs a non-zero ModelCount and an assigned system, checked in that order, with
      ' a separate message for each failure.
      If ModelCount(ActEdt) > 0 Then
        If Project.SystemAssigned() Then
          ShowModalDialog(New MapPublish)
        Else
          EchoString(ActEdt, "DS> Current Drawing System Not Assigned!", True)
        End If
      Else
        EchoString(ActEdt, "DS> Current Drawing Appears Empty !!!", True)
      End If
    End If
  End Sub

  <CommandMethod("MapShpMan")> Public Shared Sub MapShpMan()
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New MapShapeMan)
    End If
  End Sub

  <CommandMethod("ObjCrdTrn")> Public Shared Sub ObjCrdTrn()
    If SysLicValidate(LicFlags.NumShot) Then
      GenCmdUtils.Transform()
    End If
  End Sub

  <CommandMethod("ObjOrdLay")> Public Shared Sub ObjOrdLay() 'Open the order by layer dialog
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New DisOrdByLayer)
    End If
  End Sub
    <CommandMethod("GenDmsDec")> Public Shared Sub GenDmsDec()
        If SysLicValidate(LicFlags.NumShot) Then
            ' Singleton palette with KeepFocus set and a minimum width of 525.
            If DmsDec Is Nothing Then
                DmsDec = New PaletteSet("GenDmsDec", New Guid("A28C4761-6E7E-46AE-B61F-9C90064A9B71"))
                Dim DmsCon As New GenDmsConv
                DmsDec.Add("GenDmsDec", DmsCon)
                DmsDec.MinimumSize = New Size(525, 100)
                DmsDec.KeepFocus = True
            End If
            DmsDec.Visible = True
        End If
    End Sub

  <CommandMethod("GenLtpLeg")> Public Shared Sub GenLtpLeg()
    If SysLicValidate(LicFlags.NumShot) Then
      GenLegends.LtypeLegend()
    End If
  End Sub

  <CommandMethod("GenLtpMan")> Public Shared Sub GenLtpMan()
    If SysLicValidate(LicFlags.NumShot) Then
      ShowModalDialog(New GenLtpMan)
    End If
  End Sub
  <CommandMethod("GenPntExp")> Public Shared Sub GenPntExp()
    If SysLicValidate(LicFlags.NumShot) Then
      GenCmdUtils.PointExport()
    End If
  End Sub

    ' 2014-08-25 - Added command GenPntImp
    <CommandMethod("GenPntImp")> Public Shared Sub GenPntImp()
        If SysLicValidate(LicFlags.NumShot) Then
            GenCmdUtils.PointImport()
        End If
    End Sub

    <CommandMethod("GenRotDwg")> Public Shared Sub GenRotDwg()
    If SysLicValidate(LicFlags.NumShot) Then
      GenCmdUtils.RotateDwg()
    End If
  End Sub

  <CommandMethod("GenSclXyz")> Public Shared Sub GenSclXyz()
    If SysLicValidate(LicFlags.NumShot) Then
      GenCmdUtils.ScaleXYZ()
    End If
  End Sub

  <CommandMethod("GenSclUni")> Public Shared Sub GenSclUni()
    If SysLicValidate(LicFlags.NumShot) Then
      GenCmdUtils.ScaleUnits()
    End If
  End Sub

  <CommandMethod("GenSymLeg")> Public Shared Sub GenSymLeg()
    If SysLicValidate(LicFlags.NumShot) Then
      GenLegends.SymbolLegend()
    End If
  End Sub
  ' 2014-06-02 Added command GenSymMan
  <CommandMethod("GenSymMan")> Public Shared Sub GenSymMan()
    If SysLicValidate(LicFlags.NumShot) Then
      ' The symbol manager palette is created once and its control is added under the name
      ' "SymbolMan".
      If LibSym Is Nothing Then
        LibSym = New PaletteSet("GenSymMan", New Guid("FEE01BD8-7EB6-472D-BB41-7F6F4C9A38A5"))
        Dim SymCon As New GenSymMan
        LibSym.Add("SymbolMan", SymCon)
        LibSym.MinimumSize = New Size(200, 100)
        LibSym.KeepFocus = True
      End If
      LibSym.Visible = True
    End If
  End Sub

    ' 2013-10-23 - Add GenTblOut command to Geospatial Library
    <CommandMethod("GenTblOut")> Public Shared Sub GenTblOut() ' Select Data Extraction Table and output it to csv file
        ' Calls GenCmdUtils.TableOutput directly, with no SysLicValidate call.
        GenCmdUtils.TableOutput()
    End Sub

    <CommandMethod("UC", CommandFlags.Transparent)>
  Public Shared Sub GenUniCnv()
    ' UC is transparent, so unit conversion can run inside another command's prompt.
    If SysLicValidate(LicFlags.NumShot) Then
      GenCmdUtils.UnitConvert()
    End If
  End Sub

  <CommandMethod("GenVueFrm")> Public Shared Sub GenVueFrm()
    If SysLicValidate(LicFlags.NumShot) Then
      GenCmdUtils.ViewFrameViews()
    End If
  End Sub
    ' 2013-06-08 - Change from "TrmImpExp" format to "TrmFxlCmd"- Trimble Format
    <CommandMethod("TrmFxlCmd")> Public Shared Sub TrmFxlCmd() ' Convert Trimble FXL to Civil 3D DWG
        ' Runs the FXL conversion routine directly, with no SysLicValidate call.
        GenCmdUtils.TrimbleFXL()
    End Sub

End Class
