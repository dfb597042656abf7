Option Explicit On

Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime

Imports DotNetSupp

''' <summary>
''' Most routines open objects through the database's top transaction and do not start one, so
''' callers must have a transaction running.
''' </summary>
Public Module SupExtDatabase

#Region "Supporing Routines"
    ''' <summary>
    '''   Returns a reference to the active document database.
    ''' </summary>

    Public Function ActDbs() As Database
        ' MdiActiveDocument is Nothing when no drawing is open, so this requires an active
        ' document.
        ActDbs = Application.DocumentManager.MdiActiveDocument.Database
    End Function
#End Region

#Region "Blocks, General Routines"
    ''' <summary>
    '''  Add a new block name, return ObjectId.
    ''' </summary>
    ''' <param name="DatBas">The block is added to thie database.</param>
    ''' <param name="BlkNam">The name of the block.</param>
    ''' <returns>The object id of te new block, or null no block added.</returns>
    ''' <remarks></remarks>
    Public Function BlockAdd(ByRef DatBas As Database, BlkNam As String) As ObjectId
        BlockAdd = ObjectId.Null
        Dim DbsTrn As Transaction = DatBas.TransactionManager.TopTransaction
        Dim DbsBlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
        ' An existing name returns Null, not the id of the existing block, and the name is not
        ' validated before it is added.
        If Not DbsBlkTbl.Has(BlkNam) Then
            Dim DbsBlkBtr As New BlockTableRecord
            DbsBlkBtr.Name = BlkNam
            DbsBlkTbl.Add(DbsBlkBtr)
            DbsTrn.AddNewlyCreatedDBObject(DbsBlkBtr, True)
            BlockAdd = DbsBlkBtr.ObjectId
        End If
    End Function

    ''' <summary>
    ''' Add anonymous block to the block table, return block reference.
    ''' </summary>
    ''' <param name="DatBas">The anonymous block is added to this database.</param>
    ''' <returns>The block reference of the new blcok.</returns>
    ''' <remarks></remarks>
    Public Function BlockAddAnon(ByRef DatBas As Database) As BlockTableRecord
        Dim ActTrn As Transaction = DatBas.TransactionManager.TopTransaction
        Using BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
            Dim NewBtr As New BlockTableRecord
            ' The "*U" name makes AutoCAD assign the next free anonymous block name when the
            ' record is added.
            NewBtr.Name = "*U"
            BlkTbl.Add(NewBtr)
            ' The returned record stays open under the caller's transaction, which must already be
            ' running.
            ActTrn.AddNewlyCreatedDBObject(NewBtr, True)
            Return NewBtr
        End Using
    End Function

    ''' <summary>
    '''  Get list of block name attribute definition Tags
    ''' </summary>
    ''' <param name="DatBas">Database containing te block</param>
    ''' <param name="SrcBlk">Te source block from which to extract the attribute tags.</param>
    ''' <returns>List of tag names.</returns>
    ''' <remarks></remarks>
    Public Function BlockAttrTags(ByRef DatBas As Database, SrcBlk As String) As List(Of String)
        BlockAttrTags = New List(Of String)
        Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
        Dim Btr As BlockTableRecord = BlkTbl(SrcBlk).GetObject(OpenMode.ForRead)
        For Each Oid As ObjectId In Btr
            Dim Dbo As Entity = Oid.GetObject(OpenMode.ForRead)
            If TypeOf Dbo Is AttributeDefinition Then

                Dim AttDef As AttributeDefinition = Dbo
                ' Tags are upper-cased so callers can compare them regardless of case. The block
                ' indexer requires SrcBlk to exist.
                BlockAttrTags.Add(AttDef.Tag.ToUpper)
            End If
        Next
    End Function

    ''' <summary>
    ''' Rename all block table records marked as erased in the block table.
    ''' </summary>
    ''' <param name="DatBas">The database obejct containing the block table.</param>
    ''' <returns>True success, false no erased object detected.</returns>
    ''' <remarks></remarks>
    Public Function BlockAudit(ByRef DatBas As Database) As Boolean
        BlockAudit = False
        ' The extra arguments open erased objects and open on locked layers, so erased records can
        ' be renamed.
        Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite, True, True)
        ' IncludingErased is needed because plain enumeration of the table skips erased records.
        For Each Oid As ObjectId In BlkTbl.IncludingErased
            If Oid.IsErased And Not Oid.IsNull Then
                If Oid.IsValid Then
                    Try
                        Dim EraBtr As BlockTableRecord = Oid.GetObject(OpenMode.ForWrite, True, True)
                        ' Each erased record gets a generated key from GenDateTime as its name. A
                        ' failure on one record is echoed, and the loop continues with the next.
                        EraBtr.Name = GenDateTime.DateTimeKey(Nothing)
                        BlockAudit = True
                    Catch ex As Exception
                        EchoString(ActEdt, ex.ToString, True)
                    End Try
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Return list of block names.
    ''' </summary>
    ''' <param name="DatBas">The database containing the block table.</param>
    ''' <param name="IncXrf">Includes block defined in an exernal reference if true.</param>
    ''' <param name="AttReq">Attribute definitions required required if true.</param>
    ''' <returns>List of block names.</returns>
    ''' <remarks></remarks>
    Public Function BlockList(ByRef DatBas As Database, IncXrf As Boolean, Optional AttReq As Boolean = False) As List(Of String)
        BlockList = New List(Of String)
        Dim Blocks As List(Of ObjectId) = ValidBlocks(DatBas, IncXrf, AttReq)
        For Each Btrid In Blocks
            Using Btr As BlockTableRecord = Btrid.GetObject(OpenMode.ForRead)
                BlockList.Add(Btr.Name)
            End Using
        Next
        ' Names are sorted with the default string comparer, which depends on the current culture.
        BlockList.Sort()
    End Function

    ''' <summary>
    '''  Return dictionary of block name vs. comment.
    ''' </summary>
    ''' <param name="DatBas">The database to be considered.</param>
    ''' <param name="IncXrf">CLude external references if true.</param>
    ''' <param name="AttReq">Block must have attribute definitions if true.</param>
    ''' <returns>Block name dictionary reference.</returns>
    ''' <remarks></remarks>
    Public Function BlockCommentDict(ByRef DatBas As Database, IncXrf As Boolean, Optional AttReq As Boolean = False) As Dictionary(Of String, String)

        Dim Lst As New SortedDictionary(Of String, String)
        Dim Blks As List(Of ObjectId) = ValidBlocks(DatBas, IncXrf, AttReq)
        For Each Oid In Blks
            Dim Btr As BlockTableRecord = Oid.GetObject(OpenMode.ForRead)
            Lst.Add(Btr.Name, Btr.Comments)
        Next
        ' The sorted copy sets the order of insertion into this case-insensitive result; the
        ' results of BlockDictionary and LayoutDictionary are built the same way.
        Dim Ret As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each Itm In Lst
            Ret.Add(Itm.Key, Itm.Value)
        Next
        Return Ret
    End Function

    ''' <summary>
    ''' Return dictionary of block name versus ObjectId.
    ''' </summary>
    ''' <param name="DatBas">The database to be considered.</param>
    ''' <param name="IncXrf">CLude external references if true.</param>
    ''' <param name="AttReq">Block must have attribute definitions if true.</param>
    ''' <returns>Block name dictionary reference.</returns>
    ''' <remarks></remarks>
    Public Function BlockDictionary(ByRef DatBas As Database, IncXrf As Boolean, Optional AttReq As Boolean = False) As Dictionary(Of String, ObjectId)

        Dim Lst As New SortedDictionary(Of String, ObjectId)
        Dim Blks As List(Of ObjectId) = ValidBlocks(DatBas, IncXrf, AttReq)
        For Each Oid In Blks
            Dim Btr As BlockTableRecord = Oid.GetObject(OpenMode.ForRead)
            Lst.Add(Btr.Name, Oid)
        Next
        Dim Ret As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        For Each Itm In Lst
            Ret.Add(Itm.Key, Itm.Value)
        Next
        Return Ret
    End Function

    ''' <summary>
    ''' Load new block definition based on block name, return falses if fails.
    ''' </summary>
    ''' <param name="DatBas">Database to which block  is added.</param>
    ''' <param name="SrcFil">Source file containg one block named BlkNam.</param>
    ''' <param name="BlkNam">Block name from which to insert the new block.</param>
    ''' <returns>True if successful, false if block not loaded or alreadty exists.</returns>
    ''' <remarks>Source file may be a DWG, DXF, or contain just a single block.</remarks>
    Public Function BlockLoad(ByRef DatBas As Database, SrcFil As String, BlkNam As String) As Boolean
        BlockLoad = False
        ' The source database is built without a default drawing and without a document, so it can
        ' receive a file read.
        Using SrcBas As New Database(False, True)
            If IO.Path.GetExtension(SrcFil).ToUpper = ".DWG" Then
                SrcBas.ReadDwgFile(SrcFil, IO.FileShare.Read, True, "")
            ElseIf IO.Path.GetExtension(SrcFil).ToUpper = ".DXF" Then
                Dim Lgf As String = SrcFil & ".log"
                Dim Exi = File.Exists(Lgf)
                SrcBas.DxfIn(SrcFil, Lgf)
                ' The log file is deleted only when it did not exist before the import and ended
                ' up empty, so an earlier log is always kept.
                If Not Exi And FileLen(Lgf) = 0 Then File.Delete(Lgf)
            End If
            ' The whole source database becomes the definition named BlkNam. For an extension
            ' other than DWG or DXF nothing is read, and an empty database is inserted.
            DatBas.Insert(BlkNam, SrcBas, False)
            ' True is returned whenever no exception occurs; read or insert failures leave the
            ' function through an exception.
            BlockLoad = True
        End Using
    End Function

    ''' <summary>
    ''' Get BlockTableRecord by name.
    ''' </summary>
    ''' <param name="DatBas">Database containing block table.</param>
    ''' <param name="BlkNam">The name of the blokc of interest.</param>
    ''' <param name="OpnMod">Oepn mode for returned block table record.</param>
    ''' <returns>The block table record or nothing if block not located.</returns>
    ''' <remarks></remarks>
    Public Function BlockRecByName(ByRef DatBas As Database, BlkNam As String, OpnMod As OpenMode) As BlockTableRecord
        BlockRecByName = Nothing
        Using SymTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            If SymTbl.Has(BlkNam) Then
                BlockRecByName = SymTbl.Item(BlkNam).GetObject(OpnMod)
            Else
                For Each EntOid As ObjectId In SymTbl
                    Using SymTblRcd As BlockTableRecord = EntOid.GetObject(OpenMode.ForRead)
                        If SymTblRcd.Name.ToUpper = BlkNam.ToUpper Then
                            BlockRecByName = SymTblRcd
                            Exit For
                        End If
                    End Using
                Next
            End If
        End Using
    End Function

#End Region

#Region "Dimstyle Related Routines"
    ''' <summary>
    '''  Returns list of dimstyle names.
    ''' </summary>
    ''' <param name="IncXrf">Include external reference blocks is true.</param>
    ''' <returns>Dimstyle name list.</returns>
    ''' <remarks></remarks>

    Public Function DimStyleList(IncXrf As Boolean) As List(Of String)
        DimStyleList = New List(Of String)
        Dim ActDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
        ' The transaction is never committed, and only reads happen inside it, so nothing in the
        ' drawing changes.
        Using ActTrn As Transaction = ActDwg.TransactionManager.StartTransaction
            Dim DimSty As DimStyleTable = ActDwg.DimStyleTableId.GetObject(OpenMode.ForRead, False)
            For Each Oid As ObjectId In DimSty
                Dim Dsr As DimStyleTableRecord = ActTrn.GetObject(Oid, OpenMode.ForRead)
                If Not IncXrf Then
                    ' IsDependent marks styles that come from an external reference; they are kept
                    ' only when IncXrf is True.
                    If Not Dsr.IsDependent Then
                        DimStyleList.Add(Dsr.Name)
                    End If
                Else
                    DimStyleList.Add(Dsr.Name)
                End If
            Next
        End Using
    End Function

    ''' <summary>
    ''' Return the ObjectId of the arrowhead block. Calls to this
    ''' routine may trigger AutoCad to create the Block.
    ''' </summary>
    ''' <param name="ArrNam">Name of the system variable to be considered.</param>
    ''' <param name="NewNam">New name for arrow if existing.</param>
    ''' <returns>The objectid of the arrow block.</returns>
    ''' <remarks></remarks>
    Public Function DimArrowObjectId(ArrNam As String, NewNam As String) As ObjectId
        DimArrowObjectId = ObjectId.Null
        Dim OldVar As String = Application.GetSystemVariable(ArrNam)
        OldVar = IIf(GenStrings.IsValid(OldVar), OldVar, ".")
        ' Setting the variable to NewNam and then restoring it makes AutoCAD create the arrowhead
        ' block if it is missing, so the block table lookup below can find it. The variable ends
        ' with its prior value, or "." when that value fails IsValid.
        Application.SetSystemVariable(ArrNam, NewNam)
        Application.SetSystemVariable(ArrNam, OldVar)
        ' The block table indexer requires a block named NewNam in the active database, whatever
        ' database the caller is working on.
        DimArrowObjectId = CType(ActDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable).Item(NewNam)
    End Function

#End Region

#Region "Image Dictionary Routines"
    ''' <summary>
    ''' Determine is images was added to Image Dictionary.
    ''' </summary>
    ''' <param name="DatBas">The source database.</param>
    ''' <param name="ImgNam">Name of the image of interest.</param>
    ''' <returns>True if found</returns>
    ''' <remarks></remarks>
    Public Function HasImage(DatBas As Database, ImgNam As String) As Boolean
        HasImage = False
        Dim ImgDictId As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
        ' A drawing without an image dictionary returns False instead of creating one.
        If Not ImgDictId.IsValid Then Exit Function
        Using ImgDict As DBDictionary = ImgDictId.GetObject(OpenMode.ForWrite)
            For Each Des As DBDictionaryEntry In ImgDict
                If Des.Key.ToUpper = ImgNam.ToUpper Then
                    HasImage = True
                    Exit For
                End If
            Next
        End Using
    End Function

    ''' <summary>
    ''' Add image to the Image Dictionary, return image definition object.
    ''' </summary>
    ''' <param name="DatBas">The source database.</param>
    ''' <param name="ImgFil">The source image file.</param>
    ''' <returns>The image definition object.</returns>
    ''' <remarks></remarks>
    Public Function ImageLoad(DatBas As Database, ImgFil As String) As RasterImageDef
        Dim ActTrn As Transaction = DatBas.TransactionManager.TopTransaction
        Dim ImgDicOid As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
        ' The image dictionary is created on demand, so this routine works on a drawing that has
        ' never held an image.
        If ImgDicOid.IsNull Then ImgDicOid = RasterImageDef.CreateImageDictionary(DatBas)
        Using ImgDic As DBDictionary = ImgDicOid.GetObject(OpenMode.ForWrite)
            ' The dictionary key is the upper-cased file name without folder or extension, so
            ' "Site.png" and "site.jpg" in any folder share the key "SITE".
            Dim ImgNam As String = UCase(IO.Path.GetFileNameWithoutExtension(ImgFil))
            Dim ImgDef As RasterImageDef = Nothing
            Dim ImgOid As ObjectId = ObjectId.Null
            If ImgDic.Contains(ImgNam) Then
                ImgOid = ImgDic.GetAt(ImgNam)
                ImgDef = ImgOid.GetObject(OpenMode.ForWrite)
                ' An existing definition is returned opened for write, with its SourceFileName and
                ' loaded state unchanged, even when ImgFil points to a different file.
                Return ImgDef
            End If
            ImgDef = New RasterImageDef
            ImgDef.SourceFileName = ImgFil
            ' The definition is first placed in the dictionary, then loaded, and only then
            ' registered with the transaction; a transaction must already be running.
            ImgOid = ImgDic.SetAt(ImgNam, ImgDef)
            ImgDef.Load()
            ActTrn.AddNewlyCreatedDBObject(ImgDef, True)
            Return ImgDef
        End Using
    End Function

#End Region

#Region "Layer Related Routines"
    ''' <summary>
    '''   Add a layer to the layer table, return layer ObjectId.
    ''' </summary>
    ''' <param name="DatBas">The database containing the layer table.</param>
    ''' <param name="LayNam">The name of the layer..</param>
    ''' <param name="LayCol">Optional layer color index, default leaves the color unchanged.</param>
    ''' <returns>The ObjectId of the layer.</returns>
    ''' <remarks></remarks>

    <System.Runtime.CompilerServices.Extension()>
    Public Function LayerAdd(ByRef DatBas As Database, LayNam As String, Optional LayCol As Integer = -1) As ObjectId
        'Check for blank and null layers or nothing layer zero
        LayerAdd = DatBas.LayerZero
        If Not String.IsNullOrEmpty(LayNam) Then
            Dim LayTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
            Try
                For Each Oid As ObjectId In LayTbl
                    Using LayRcd As LayerTableRecord = Oid.GetObject(OpenMode.ForRead)
                        If LayRcd.Name.ToUpper = LayNam.ToUpper Then
                            LayerAdd = Oid
                            Exit For
                        End If
                    End Using
                Next

                'Check if layer was found
                If LayerAdd = DatBas.LayerZero Then

                    'Add new layer to layer table, use the basenam as the layer name
                    Try
                        SymbolUtilityServices.ValidateSymbolName(LayNam, False)
                        Using LayRcd As New LayerTableRecord
                            LayRcd.Name = LayNam
                            ' The table was opened for read for the scan and must be upgraded
                            ' before a record can be added.
                            LayTbl.UpgradeOpen()
                            LayTbl.Add(LayRcd)
                            ActTrn.AddNewlyCreatedDBObject(LayRcd, True)
                            ' The colour is applied only to a newly created layer and only for an
                            ' index of 0 or more; an existing layer keeps its colour.
                            If LayCol > -1 Then LayRcd.Color = Color.FromColorIndex(ColorMethod.ByAci, CShort(LayCol))
                            LayerAdd = LayRcd.ObjectId
                        End Using
                    Catch ex As Exception
                    End Try
                End If

            Finally
                LayTbl.Dispose()
            End Try
        End If
    End Function

    ''' <summary>
    ''' Erase all entities on a specified layer.
    ''' </summary>
    ''' <param name="DatBas">The database referencing layer containing the entities to be removed.</param>
    ''' <param name="LayNam">The layer of interest.</param>
    ''' <remarks></remarks>
    Public Sub LayerEmpty(ByRef DatBas As Database, LayNam As String)

        Dim ActTrn As Transaction = DatBas.TransactionManager.TopTransaction
        Dim TypVal(0) As TypedValue
        TypVal(0) = New TypedValue(DxfCode.LayerName, LayNam)
        ' The layer name goes through a selection filter, so wildcard characters in LayNam such as
        ' "*" or "#" act as patterns and can match several layers.
        Dim SelRes As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(TypVal))
        ' When nothing matches, the result value is Nothing and nothing is erased.
        If SelRes.Value Is Nothing Then Exit Sub

        Using SupSet As New ObjectIdCollection(SelRes.Value.GetObjectIds)
            For Each OidHld As ObjectId In SupSet
                ' A transaction must already be running, since every erased entity is opened
                ' through it.
                Using DbsEnt As Entity = ActTrn.GetObject(OidHld, OpenMode.ForWrite)
                    DbsEnt.Erase()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Returns list of layer names.
    ''' </summary>
    ''' <param name="DatBas">Database containing the layer table.</param>
    ''' <param name="IncXrf">Include external reference layer names if true.</param>
    ''' <returns>The layer name list.</returns>
    ''' <remarks></remarks>
    Public Function LayerList(ByRef DatBas As Database, IncXrf As Boolean) As List(Of String)
        Dim Flag As Boolean = False
        LayerList = New List(Of String)

        Dim LayTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
        For Each Oid As ObjectId In LayTbl
            Dim LayRcd As LayerTableRecord = Oid.GetObject(OpenMode.ForRead)
            Flag = True
            ' A "|" in a symbol name marks a name that depends on an external reference; such
            ' names are dropped unless IncXrf is True.
            If InStr(LayRcd.Name, "|") > 0 And Not IncXrf Then Flag = False
            If Flag Then LayerList.Add(LayRcd.Name)
        Next
    End Function

    ''' <summary>
    '''   Get dictionary of layer ObjectId vs layer name.
    ''' </summary>
    ''' <param name="DatBas">The database containing the layer table for evaluation.</param>
    ''' <returns>Returns dictionary of Oid to name.</returns>
    ''' <remarks></remarks>
    Public Function LayerNameDictionary(ByRef DatBas As Database) As Dictionary(Of ObjectId, String)
        LayerNameDictionary = New Dictionary(Of ObjectId, String)
        Using LayTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
            For Each Oid As ObjectId In LayTbl
                Using LayTrc As LayerTableRecord = Oid.GetObject(OpenMode.ForRead)
                    LayerNameDictionary.Add(LayTrc.ObjectId, LayTrc.Name)
                End Using
            Next
        End Using
    End Function

    ''' <summary>
    ''' Get dictionary of layer name vs. ObjectId.
    ''' </summary>
    ''' <param name="DatBas">The database containing the layer table for evaluation.</param>
    ''' <returns>Returns dictionary of layer name to ObjectId.</returns>
    ''' <remarks></remarks>
    Public Function LayerNameReference(ByRef DatBas As Database) As Dictionary(Of String, ObjectId)
        LayerNameReference = New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        Using LayTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
            For Each Oid As ObjectId In LayTbl
                Using LayTrc As LayerTableRecord = Oid.GetObject(OpenMode.ForRead)
                    LayerNameReference.Add(LayTrc.Name, LayTrc.ObjectId)
                End Using
            Next
        End Using
    End Function

    ''' <summary>
    ''' Get a layer usage status dictionary that is it the layer used and visible is a value of true when the key is specified.
    ''' </summary>
    ''' <param name="DatBas">The database to be evaluated.</param>
    ''' <param name="RefUse">True to generate new usage data.</param>
    ''' <returns>Sorted dictionary.</returns>
    ''' <remarks></remarks>
    Public Function LayerVisDictionary(ByRef DatBas As Database, Optional RefUse As Boolean = False) As SortedDictionary(Of String, Boolean)
        LayerVisDictionary = New SortedDictionary(Of String, Boolean)
        Dim LayTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
        If RefUse Then
            LayTbl.UpgradeOpen()
            ' IsUsed is only current after GenerateUsageData, which needs the table open for
            ' write. With RefUse False the values reflect whatever usage data was generated last.
            LayTbl.GenerateUsageData()
        End If
        For Each Oid As ObjectId In LayTbl
            Dim LayTrc As LayerTableRecord = Oid.GetObject(OpenMode.ForRead)
            ' True only for a layer that is used, not frozen and not off; every layer gets an
            ' entry either way.
            Dim _Val As Boolean = LayTrc.IsUsed AndAlso (Not LayTrc.IsFrozen) AndAlso (Not LayTrc.IsOff)
            LayerVisDictionary.Add(LayTrc.Name, _Val)
        Next
    End Function

    '''<summary>
    '''Update dictrionary of defined filters, static filgers only.
    '''</summary>
    '''<param name="DatBas">The active database.</param>
    '''<returns>SortedDictionary of filter name versus list of ojectId.</returns>

    Public Function FilterDictionary(ByRef DatBas As Database) As SortedDictionary(Of String, List(Of ObjectId))
        Dim Ret As New SortedDictionary(Of String, List(Of ObjectId))
        Dim ActTrn As Transaction = DatBas.TransactionManager.TopTransaction
        Dim LyrMgr As Autodesk.AutoCAD.LayerManager.LayerFilterTree = DatBas.LayerFilters
        Dim FltCol As Autodesk.AutoCAD.LayerManager.LayerFilterCollection = LyrMgr.Root.NestedFilters
        Dim LayTbl As LayerTable = ActTrn.GetObject(DatBas.LayerTableId, OpenMode.ForRead)
        For Each Flt As Autodesk.AutoCAD.LayerManager.LayerFilter In FltCol
            ' Only filters directly under the root are visited. Group filters, made of id lists,
            ' and dynamically generated filters are skipped, and filters nested inside a kept
            ' filter are not visited.
            If Not Flt.IsIdFilter Then
                If Not Flt.DynamicallyGenerated Then
                    Dim Ids As New List(Of ObjectId)
                    For Each Oid As ObjectId In LayTbl
                        Dim LT As LayerTableRecord = ActTrn.GetObject(Oid, OpenMode.ForRead)
                        ' Each kept filter is evaluated against every layer, so the work is
                        ' filters times layers.
                        If Flt.Filter(LT) Then
                            Ids.Add(Oid)
                        End If
                    Next
                    Ret.Add(Flt.Name, Ids)
                End If
            End If
        Next
        Return Ret
    End Function

#End Region

#Region "Layout Related Routines"
    ''' <summary>
    '''   Returns a dictionary of layout name vs. ObjectId.
    ''' </summary>
    ''' <param name="DatBas">The database to be considered.</param>
    ''' <returns>Dictionary of layout name vs. ObjectId.</returns>
    ''' <remarks></remarks>
    Public Function LayoutDictionary(ByRef DatBas As Database) As Dictionary(Of String, ObjectId)

        Dim Lst As New SortedDictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)

        Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
        For Each Oid As ObjectId In BlkTbl
            Dim Btr As BlockTableRecord = Oid.GetObject(OpenMode.ForRead)
            ' Layouts are found through their block records, so the list follows block table
            ' order, and model space is included.
            If Btr.IsLayout Then
                Dim DicLay As Layout = Btr.LayoutId.GetObject(OpenMode.ForRead)
                Lst.Add(DicLay.LayoutName, DicLay.ObjectId)
            End If
        Next
        Dim Ret As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        For Each Itm In Lst
            Ret.Add(Itm.Key, Itm.Value)
        Next
        Return Ret
    End Function

    ''' <summary>
    ''' Returns list of layout names.
    ''' </summary>
    ''' <param name="DatBas">The database containing the layout dictionary to be considered.</param>
    ''' <returns>List of layout names.</returns>
    ''' <remarks></remarks>
    Public Function LayoutList(ByRef DatBas As Database) As List(Of String)
        LayoutList = New List(Of String)
        Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
        For Each Oid As ObjectId In BlkTbl
            Dim Btr As BlockTableRecord = Oid.GetObject(OpenMode.ForRead)
            If Btr.IsLayout Then
                Dim DicLay As Layout = Btr.LayoutId.GetObject(OpenMode.ForRead)
                LayoutList.Add(DicLay.LayoutName)
            End If
        Next
    End Function

#End Region

#Region "Linetype Related Routines"
    ''' <summary>
    ''' Add specified linetype definitions, return the ObjectId of the linetype
    ''' or the ObjectId of Continuous.
    ''' </summary>
    ''' <param name="DatBas">The database to be considered.</param>
    ''' <param name="LtpNam">The name of the linetype to be added.</param>
    ''' <returns>ObjectId of the linetype else Continuous.</returns>
    ''' <remarks></remarks>
    Public Function LtypeAdd(ByRef DatBas As Database, LtpNam As String) As ObjectId
        Dim DbsTrn As Transaction = DatBas.TransactionManager.TopTransaction
        Using LtTbl As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)
            ' Continuous is taken first, so any name that cannot be loaded falls back to it.
            LtypeAdd = LtTbl("Continuous")
            If GenStrings.IsValid(LtpNam) Then
                ' The name is passed through StripSpecial before any lookup, so the table is
                ' searched with the changed name, not LtpNam as given.
                LtpNam = StripSpecial(LtpNam, "")
                If Not LtTbl.Has(LtpNam) Then
                    Try
                        ' LoadLineTypeFile throws when the name is not defined in ACAD.LIN; the
                        ' error is ignored, and the Has check below decides the result.
                        DatBas.LoadLineTypeFile(LtpNam, "ACAD.LIN")
                    Catch ex As Exception
                    End Try
                End If
                If LtTbl.Has(LtpNam) Then LtypeAdd = LtTbl(LtpNam)
            End If
        End Using
    End Function

    ''' <summary>
    '''   Add distance only text string to the db.
    ''' </summary>
    ''' <param name="DatBas">The database containing the linetype dictionary.</param>
    ''' <param name="TxtStr">The text string to be applied to the linetype.</param>
    ''' <param name="StyNam">Optional text style detsired if avalibale. Default is "Standard"</param>
    ''' <returns>True if string added else false.</returns>
    ''' <remarks></remarks>
    Public Function LtypeAddText(ByRef DatBas As Database, TxtStr As String, Optional StyNam As String = "Standard") As Boolean
        LtypeAddText = False
        Dim LtpTbl As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForWrite)
        If Not LtpTbl.Has(TxtStr.ToUpper) Then

            ' Add a new descriptive pattern, which shows the defined textual content.
            Dim LtpRcd As New LinetypeTableRecord
            ' The record name is the upper-cased text, while Comments keep the original case, so
            ' "Abc" and "ABC" map to the same linetype and the second call returns False.
            LtpRcd.Name = TxtStr.ToUpper
            LtpRcd.Comments = TxtStr

            ' Define two dash length items for the linetype.

            LtpRcd.NumDashes = 2
            LtpRcd.SetDashLengthAt(0, 3)
            ' A negative dash length is a gap, and it grows with the text length: for "ABCD" the
            ' gap is -0.185 * 4 = -0.74 after a dash of 3.
            LtpRcd.SetDashLengthAt(1, -0.185 * TxtStr.Length)
            ' The text, its scale of 0.125 and the offset (0.1, -0.03125) all attach to dash 0,
            ' the solid dash.
            LtpRcd.SetTextAt(0, TxtStr)
            LtpRcd.SetShapeScaleAt(0, 0.125)

            ' Specify the text style for this dash's associated text.
            Dim FnxTbl As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForRead)
            ' StyNam must already exist in the text style table; the indexer has no fallback to
            ' "Standard" when it is missing.
            Dim CurTxs As TextStyleTableRecord = FnxTbl.Item(StyNam).GetObject(OpenMode.ForRead)
            LtpRcd.SetShapeStyleAt(0, CurTxs.ObjectId)

            ' Set the text offset for this dash's associated text.
            LtpRcd.SetShapeOffsetAt(0, New Vector2d(0.1, -0.03125))

            ' Make sure the repeating pattern is properly sized.
            LtpRcd.PatternLength = 3 + 0.185 * TxtStr.Length
            LtpTbl.Add(LtpRcd)
            ActTrn.AddNewlyCreatedDBObject(LtpRcd, True)
            LtypeAddText = True
        End If
    End Function

    ''' <summary>
    '''   Get dictionary of linetype name vs. ObjectId.
    ''' </summary>
    ''' <param name="DatBas">The database containing the linetype dictionary.</param>
    ''' <param name="IncXrf">Includes linetype in xrfs if true.</param>
    ''' <returns>Linetype dictionary of name versus ObjectId</returns>
    ''' <remarks></remarks>
    Public Function LtypeDictionary(ByRef DatBas As Database, Optional IncXrf As Boolean = False) As Dictionary(Of String, ObjectId)
        ' The sorted copy is case-sensitive, and the dictionary returned from it uses the default
        ' comparer, so lookups here are case-sensitive, unlike BlockDictionary.
        Dim LtpLst As New SortedDictionary(Of String, ObjectId)
        Dim LtpTbl As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)
        For Each Oid As ObjectId In LtpTbl
            Dim LtpRcd As LinetypeTableRecord = Oid.GetObject(OpenMode.ForRead, False)
            If InStr(LtpRcd.Name, "|") > 0 And Not IncXrf Then Continue For
            LtpLst.Add(LtpRcd.Name, Oid)
        Next
        LtypeDictionary = New Dictionary(Of String, ObjectId)
        For Each Itm In LtpLst
            LtypeDictionary.Add(Itm.Key, Itm.Value)
        Next
    End Function

    ''' <summary>
    ''' Return linetype comment/description dictionary.
    ''' </summary>
    ''' <param name="DatBas">The database containing the linetype dictionary.</param>
    ''' <param name="IncXrf">Includes linetype in xrefs if true.</param>
    ''' <returns>Dictionary of name vs comment.</returns>
    ''' <remarks></remarks>
    Public Function LtypeCommentDict(ByRef DatBas As Database, IncXrf As Boolean) As Dictionary(Of String, String)
        Dim LtpLst As New SortedDictionary(Of String, String)
        Dim LtpTbl As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)
        For Each Oid As ObjectId In LtpTbl
            Dim LtpRcd As LinetypeTableRecord = Oid.GetObject(OpenMode.ForRead, False)
            LtpLst.Add(LtpRcd.Name, LtpRcd.Comments)
        Next
        LtypeCommentDict = New Dictionary(Of String, String)
        For Each Itm In LtpLst
            LtypeCommentDict.Add(Itm.Key, Itm.Value)
        Next
    End Function

    ''' <summary>
    '''   Returns list of linetype names.
    ''' </summary>
    ''' <param name="DatBas">The database conain the linetype dictionary.</param>
    ''' <param name="IncXrf">Includes linetype in xrefs if true.</param>
    ''' <returns>List of linetype names.</returns>
    ''' <remarks></remarks>
    Public Function LtypeList(ByRef DatBas As Database, Optional IncXrf As Boolean = False) As List(Of String)
        LtypeList = New List(Of String)
        Dim LtpTbl As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)
        For Each Oid As ObjectId In LtpTbl
            Dim LtpRcd As LinetypeTableRecord = Oid.GetObject(OpenMode.ForRead, False)
            If Not LtpRcd.IsErased Then
                Dim Flag As Boolean = True
                If InStr(LtpRcd.Name, "|") > 0 And Not IncXrf Then Flag = False
                If Flag Then LtypeList.Add(LtpRcd.Name)
            End If
        Next
    End Function

#End Region

#Region "ObjectId Related Routines"
    ''' <summary>
    '''   Erase a single object based on its ObjectId, make no assumption as to the state of the objects opening mode.
    ''' </summary>
    ''' <param name="DatBas">The database containing the object to be deleted.</param>
    ''' <param name="DelOid">The ObjectId of the object to be expresssed.</param>
    ''' <remarks></remarks>

    Public Sub ObjectErase(DatBas As Database, DelOid As ObjectId)
        ' Already erased ids are skipped. Opening for write needs a running transaction, and an
        ' object that cannot be opened for write raises an exception.
        If DelOid.IsErased = False Then
            Dim ActDbo As DBObject = DelOid.GetObject(OpenMode.ForWrite)
            ActDbo.Erase()
        End If
    End Sub

    ''' <summary>
    '''   Erase a set of objects based on a list of objectIds, make no assumption as to the state of the objects opening mode.
    '''   Ignore non erasable objects.
    ''' </summary>
    ''' <param name="DatBas">The database containing the objects to be deleted.</param>
    ''' <param name="DelLst">The list of ObjectId of the objects to be expresssed.</param>
    ''' <remarks></remarks>
    Public Sub ObjectErase(DatBas As Database, DelLst As List(Of ObjectId))
        For Each Oid As ObjectId In DelLst
            If Oid.IsErased = False Then
                Dim ActDbo As DBObject = Oid.GetObject(OpenMode.ForWrite)
                ActDbo.Erase()
            End If
        Next
    End Sub

    ''' <summary>
    '''   Erase a set of objects based on an array of objectIds, make no assumption as to the state of the objects opening mode.
    '''   Ignore non erasable objects.
    ''' </summary>
    ''' <param name="DatBas">The databanse containing the objects to be deleted.</param>
    ''' <param name="DelArr">The array of ObjectId of the objects to be expresssed.</param>
    ''' <remarks></remarks>
    Public Sub ObjectErase(DatBas As Database, DelArr As ObjectId())
        For Each Oid As ObjectId In DelArr
            If Oid.IsErased = False Then
                Dim ActDbo As DBObject = Oid.GetObject(OpenMode.ForWrite)
                ActDbo.Erase()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Get last object in the active space.
    ''' </summary>
    ''' <param name="DatBas">Database to be considered.</param>
    ''' <returns>LastObjectId of last objectId.</returns>
    ''' <remarks></remarks>
    Public Function LastObjectId(ByRef DatBas As Database) As ObjectId
        LastObjectId = ObjectId.Null
        Dim Btr As BlockTableRecord = DatBas.CurrentSpaceId.GetObject(OpenMode.ForRead)
        ' The whole current space is enumerated to reach the last id, so the cost grows with its
        ' size. Null is returned for an empty space.
        For Each Oid As ObjectId In Btr
            LastObjectId = Oid
        Next
    End Function

    ''' <summary>
    ''' Given the history marker OID return a list of sequentai object ids.
    ''' </summary>
    ''' <param name="DatBas">Databse to be considered</param>
    ''' <param name="RefOid">The reference OBjectId to start the evaluation.</param>
    ''' <param name="ExcTyp">List of Entity types to be excluded from the list.</param>
    ''' <returns>List of new objectIDs.</returns>
    ''' <remarks></remarks>
    Public Function NewObjectIds(ByRef DatBas As Database, RefOid As ObjectId, Optional ExcTyp As List(Of String) = Nothing) As List(Of ObjectId)
        NewObjectIds = New List(Of ObjectId)
        Dim ActTrn As Transaction = DatBas.TransactionManager.TopTransaction
        ' Opening the current space through the top transaction means a transaction must already
        ' be running; LastObjectId taken before a command gives the marker for this call.
        Dim Btr As BlockTableRecord = ActTrn.GetObject(DatBas.CurrentSpaceId, OpenMode.ForRead)
        Dim Flag As Boolean = False
        For Each Oid As ObjectId In Btr
            If Flag Then
                If ExcTyp Is Nothing Then
                    NewObjectIds.Add(Oid)
                Else
                    Dim Obj As Object = ActTrn.GetObject(Oid, OpenMode.ForRead)
                    ' Type names are upper-cased before GenStrings.SplitLast is applied, so ExcTyp
                    ' entries must be upper case to match. A mixed-case entry never excludes
                    ' anything.
                    If Not ExcTyp.Contains(GenStrings.SplitLast(Obj.GetType.ToString.ToUpper, "")) Then NewObjectIds.Add(Oid)
                End If
            Else
                ' Only ids that come after RefOid in the current space's enumeration order are
                ' collected, and RefOid itself is excluded. For ids A, B, C, D with RefOid B the
                ' result is C, D. If RefOid is Null or not in the current space, the result is
                ' empty.
                If Oid.Equals(RefOid) Then Flag = True
            End If
        Next
    End Function
#End Region

#Region "RegisteredApplication Routines"
    ''' <summary>
    '''   Test if registered application name exists in the database.
    ''' </summary>
    ''' <param name="DatBas">The source database containing the registered application name translation table.</param>
    ''' <param name="AppStr">The register application name for compare.</param>
    ''' <returns>True if fount, false if not located.</returns>
    ''' <remarks></remarks>
    Public Function HasAppId(ByRef DatBas As Database, AppStr As String) As Boolean
        Using RegApr As RegAppTable = DatBas.RegAppTableId.GetObject(OpenMode.ForRead)
            HasAppId = RegApr.Has(AppStr)
        End Using
    End Function
#End Region

#Region "SetWidthFill Routines"

#End Region

#Region "ModelSpace Routines"

#Region "Draw Order Related Routines"
    ''' <summary>
    '''Move Id list to the top of the draw order.
    ''' </summary>
    ''' <param name="DatBas">The dataase containing the ModelSpace.</param>
    ''' <param name="OidLst">The list of ObjectIds.</param>
    ''' <remarks></remarks>
    Public Sub ModelFloat(DatBas As Database, OidLst As List(Of ObjectId))
        Dim ActTrn As Transaction = DatBas.TransactionManager.TopTransaction
        Dim ActBtr As BlockTableRecord = SymbolUtilityServices.GetBlockModelSpaceId(DatBas).GetObject(OpenMode.ForWrite)
        Dim DodTbl As DrawOrderTable = ActTrn.GetObject(ActBtr.DrawOrderTableId, OpenMode.ForWrite)
        ' The ids must belong to model space, whose draw order table is the one changed; moving
        ' them to the top makes them draw over everything else.
        DodTbl.MoveToTop(SupExtObjectId.ToCollection(OidLst))
    End Sub
#End Region

    Public Function ModelSpaceId(DatBas As Database) As ObjectId
        Return SymbolUtilityServices.GetBlockModelSpaceId(DatBas)
    End Function

    Public Function ModelSpace(DatBas As Database, OpnMod As OpenMode) As BlockTableRecord
        Return SymbolUtilityServices.GetBlockModelSpaceId(DatBas).GetObject(OpnMod)
    End Function

#End Region

#Region "RegisteredApplication Related Routines"
    ''' <summary>
    '''   Add registered application name if it does not already exist.
    ''' </summary>
    ''' <param name="DatBas">The database to be updated.</param>
    ''' <param name="AppNam">The name of the registered application string.</param>
    ''' <returns>The registered ObjectId if succesful, Null if failed.</returns>
    ''' <remarks></remarks>
    Public Function RegAppAdd(ByRef DatBas As Database, AppNam As String) As ObjectId
        RegAppAdd = ObjectId.Null
        Dim DbsTrn As Transaction = DatBas.TransactionManager.TopTransaction
        ' An existing registered application returns its id. Null comes back only when AppNam
        ' fails IsValid.
        If GenStrings.IsValid(AppNam) Then
            Using RegApr As RegAppTable = DbsTrn.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite)
                If Not RegApr.Has(AppNam) Then
                    Using RegAdd As New RegAppTableRecord
                        RegAdd.Name = AppNam
                        RegApr.Add(RegAdd)
                        DbsTrn.AddNewlyCreatedDBObject(RegAdd, True)
                        RegAppAdd = RegAdd.ObjectId
                    End Using
                Else
                    RegAppAdd = RegApr.Item(AppNam)
                End If
            End Using
        End If
    End Function

    ''' <summary>
    ''' Delete a register application name from the registered application name table. For
    ''' example delete ADCADD_ZZ if present
    ''' </summary>
    ''' <param name="DatBas">The database to consider.</param>
    ''' <param name="AppNam">The name of the application for the ADC data to be purged.</param>
    ''' <remarks></remarks>
    Public Sub RegAppDel(ByRef DatBas As Database, AppNam As String)
        Dim DbsTrn As Transaction = DatBas.TransactionManager.TopTransaction
        If GenStrings.IsValid(AppNam) Then
            Dim RegApr As RegAppTable = DbsTrn.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite)
            If RegApr.Has(AppNam) Then

                Dim DelOidCol As New ObjectIdCollection
                Dim DelOid As ObjectId = RegApr.Item(AppNam)
                DelOidCol.Add(DelOid)
                ' Purge removes from DelOidCol every id that is still referenced, for example by
                ' extended data on an entity. The loop below only erases what survives, so a
                ' registered application that is still in use is left untouched and no error is
                ' raised.
                DatBas.Purge(DelOidCol)

                ' The collection holds at most the single id added above, so this loop runs once
                ' or not at all.
                For Each Oid As ObjectId In DelOidCol
                    Dim RegAdd As RegAppTableRecord = DbsTrn.GetObject(Oid, OpenMode.ForRead)
                    RegAdd.UpgradeOpen()
                    RegAdd.Erase()
                Next
            End If
        End If
    End Sub

#End Region

#Region "XRecord Dictionary Routines"
    ''' <summary>
    ''' Get an result buffer if the specified dictionary and xrecord exists.
    ''' </summary>
    ''' <param name="DatBas">The database containing the Info Texts.</param>
    ''' <param name="DicNam">The name of the user specified dictionary of interest.</param>
    ''' <param name="RecNam">The Xrecord of interest contained in the specifid dictionary.</param>
    ''' <returns>The xrecord resultsbuffer if found, else nothing.</returns>
    ''' <remarks></remarks>
    Public Function XRecordGet(ByRef DatBas As Database, DicNam As String, RecNam As String) As ResultBuffer

        XRecordGet = Nothing

        Dim NamedObjDic As DBDictionary = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead)
        Try
            If NamedObjDic.Contains(DicNam) Then
                Dim Oid As ObjectId = NamedObjDic.GetAt(DicNam)
                Using WorkDic As DBDictionary = Oid.GetObject(OpenMode.ForRead)
                    If WorkDic.Contains(RecNam) Then
                        Using Workxrd As Xrecord = WorkDic.GetAt(RecNam).GetObject(OpenMode.ForRead)
                            ' Nothing is returned when either the dictionary or the record is
                            ' missing; callers must test before reading the buffer.
                            XRecordGet = Workxrd.Data
                        End Using
                    End If
                End Using
            End If
        Finally
            NamedObjDic.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Get list of XRecord keys in a specified dicttionary.
    ''' </summary>
    ''' <param name="DatBas">The database to be considered.</param>
    ''' <param name="DicNam">The name of the dictionary to be considered.</param>
    ''' <returns>List of xrecord keys.</returns>
    ''' <remarks></remarks>
    Public Function XRecordKeys(ByRef DatBas As Database, DicNam As String) As List(Of String)
        XRecordKeys = New List(Of String)
        Dim NamedObjDic As DBDictionary = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead)
        Try
            If NamedObjDic.Contains(DicNam) Then
                Using WorkDic As DBDictionary = NamedObjDic.GetAt(DicNam).GetObject(OpenMode.ForRead)
                    For Each Des As DictionaryEntry In WorkDic
                        XRecordKeys.Add(Des.Key)
                    Next
                End Using
            End If
        Finally
            NamedObjDic.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Delete a named Xrecord from a specific dictionary.
    ''' </summary>
    ''' <param name="DatBas">Name of the database containing the DicNam.</param>
    ''' <param name="DicNam">Name of the dictionary to contain the RecNam.</param>
    ''' <param name="RecNam">Name of Xrecord to delete.</param>
    ''' <remarks></remarks>
    Public Sub XRecordDelete(ByRef DatBas As Database, DicNam As String, RecNam As String)
        Dim XRcdFnd As Boolean = False
        Dim NamedObjDic As DBDictionary = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForWrite)
        If NamedObjDic.Contains(DicNam) Then
            Dim WorkDic As DBDictionary = NamedObjDic.GetAt(DicNam).GetObject(OpenMode.ForWrite)
            If WorkDic.Contains(RecNam) Then
                Using Workxrd As Xrecord = WorkDic.GetAt(RecNam).GetObject(OpenMode.ForWrite)
                    ' An Xrecord with no data is left in place. The dictionary itself is never
                    ' removed here, even when it becomes empty.
                    If Not Workxrd.Data Is Nothing Then
                        Workxrd.Erase()
                    End If
                End Using
            End If
            XRcdFnd = True
        End If
    End Sub

    ''' <summary>
    ''' Remove named dictionary if exists.
    ''' </summary>
    ''' <param name="DatBas">The databsee containing the DicNam</param>
    ''' <param name="DicNam">The name of the dictionary..</param>
    ''' <returns>True if the dictionary was removed.</returns>
    ''' <remarks>May also be used to remove DbBaseSyles.</remarks>
    Public Function XRecordPurge(ByRef DatBas As Database, DicNam As String) As Boolean
        XRecordPurge = False
        Dim WorkDic As DBDictionary
        Dim NamedObjDic As DBDictionary = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForWrite)
        If NamedObjDic.Contains(DicNam) Then
            WorkDic = NamedObjDic.GetAt(DicNam).GetObject(OpenMode.ForWrite)
            ' The whole named dictionary is erased, not just one record; the result is False only
            ' when DicNam is absent.
            WorkDic.Erase()
            XRecordPurge = True
        End If
    End Function

    ''' <summary>
    ''' Rename an existing XRecord name to something else.
    ''' </summary>
    ''' <param name="DatBas">The database containing the DicNam.</param>
    ''' <param name="DicNam">The name of the dictionary to contain the XRecodnam.</param>
    ''' <param name="OldNam">The Xrecord key to be renamed.</param>
    ''' <param name="NewNam">The replacement name for OldNam</param>
    ''' <returns>True if success, false if failed.</returns>
    ''' <remarks></remarks>
    Public Function XRecordRename(ByRef DatBas As Database, DicNam As String, OldNam As String, NewNam As String) As Boolean
        XRecordRename = False
        Dim NamedObjDic As DBDictionary = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead)
        If NamedObjDic.Contains(DicNam) Then
            Dim WorkDic As DBDictionary = NamedObjDic.GetAt(DicNam).GetObject(OpenMode.ForRead)
            If WorkDic.Contains(OldNam) Then
                If Not WorkDic.Contains(NewNam) Then
                    ' OldNam must exist and NewNam must be free, so an existing record is never
                    ' overwritten by a rename.
                    WorkDic.UpgradeOpen()
                    WorkDic.SetName(OldNam, NewNam)
                    XRecordRename = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Update or create a new Xrecord in the specified dictionary.
    ''' </summary>
    ''' <param name="DatBas">Name of the database containing the DicNam.</param>
    ''' <param name="DicNam">Name of the dicitonary for update or create.</param>
    ''' <param name="RecNam">Name of the record for update or create.</param>
    ''' <param name="ResBuf">Result buffer containing the updated or new values.</param>
    ''' <returns>The ObjectID of the created or updated Xrecord.</returns>
    ''' <remarks></remarks>
    Public Function XRecordSet(ByRef DatBas As Database, DicNam As String,
                               RecNam As String, ResBuf As ResultBuffer) As ObjectId
        XRecordSet = ObjectId.Null
        ' Both names must pass IsValid, otherwise Null is returned and nothing is created.
        If GenStrings.IsValid(DicNam) AndAlso GenStrings.IsValid(RecNam) Then

            Dim ActTrn As Transaction = DatBas.TransactionManager.TopTransaction
            Dim NamedObj As DBDictionary = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForWrite)
            Try
                Dim WorkDic As DBDictionary = Nothing
                If NamedObj.Contains(DicNam) Then
                    WorkDic = NamedObj.GetAt(DicNam).GetObject(OpenMode.ForWrite)
                Else
                    WorkDic = New DBDictionary
                    ' The new dictionary is added to the named objects dictionary before it is
                    ' registered with the transaction, so it has an owner in the database first.
                    NamedObj.SetAt(DicNam, WorkDic)
                    ActTrn.AddNewlyCreatedDBObject(WorkDic, True)
                End If

                Dim XRcd As Xrecord = Nothing
                If WorkDic.Contains(RecNam) Then
                    XRcd = WorkDic.GetAt(RecNam).GetObject(OpenMode.ForWrite)
                    ' An existing record has all of its data replaced by ResBuf; values are not
                    ' merged.
                    XRcd.Data = ResBuf
                Else
                    XRcd = New Xrecord
                    XRcd.Data = ResBuf
                    WorkDic.SetAt(RecNam, XRcd)
                    ActTrn.AddNewlyCreatedDBObject(XRcd, True)
                End If

                XRecordSet = XRcd.ObjectId
                WorkDic.Dispose()
                XRcd.Dispose()

            Finally
                NamedObj.Dispose()
            End Try
        End If
    End Function

#End Region

#Region "Database Zoom Extents Routine"
    ''' <summary>
    '''   Force extents update and zoom in the active database.
    ''' </summary>
    ''' <param name="DatBas">The database to be considered.</param>
    ''' <remarks>UnderDevelopment</remarks>
    Public Sub ZoomExtents(ByRef DatBas As Database)


        Using ActTrn As Transaction = DatBas.TransactionManager.StartTransaction
            ' Only model space with TileMode on is handled; in a layout the transaction commits
            ' with nothing changed.
            If DatBas.TileMode Then
                ' UpdateExt recomputes Extmin and Extmax before they are read, so the view follows
                ' the current geometry rather than stored values.
                DatBas.UpdateExt(True)

                Dim ActVit As ViewportTable = ActTrn.GetObject(DatBas.ViewportTableId, OpenMode.ForRead)
                ' "*Active" is the viewport record for the current model space view; it is opened
                ' for write because its centre and size change.
                Dim VitAct As ViewportTableRecord = ActTrn.GetObject(ActVit("*Active"), OpenMode.ForWrite)

                Dim NewMax As Point2d = New Point2d(DatBas.Extmax.X, DatBas.Extmax.Y)
                Dim NewMin As Point2d = New Point2d(DatBas.Extmin.X, DatBas.Extmin.Y)

                ' For Extmin (0,0) and Extmax (100,50) the view centre is (50,25), the height 50
                ' and the width 100.
                VitAct.CenterPoint = NewMin + (NewMax - NewMin) / 2.0
                VitAct.Height = NewMax.Y - NewMin.Y
                VitAct.Width = NewMax.X - NewMin.X
                If DatBas Is ActDbs Then ActEdt.UpdateTiledViewportsFromDatabase()

            Else

            End If
            ' Without Commit, disposing the transaction would roll back the viewport change.
            ActTrn.Commit()
        End Using
    End Sub
#End Region

#Region "TableStyle Related Routines"

    ''' <summary>
    '''   Get table style ID if available else add new table style to dictionary.
    ''' </summary>
    ''' <param name="DatBas">The database containing the table style dictionary.</param>
    ''' <param name="StyNam">The name of the table style to be defined or added.</param>
    ''' <returns>The requested or newly defined table style.</returns>
    ''' <remarks></remarks>
    Public Function TableStyleAdd(ByRef DatBas As Database, StyNam As String) As TableStyle
        Dim TabStyDic As DBDictionary
        Dim OidTabStyDic As ObjectId = DatBas.TableStyleDictionaryId
        TabStyDic = OidTabStyDic.GetObject(OpenMode.ForWrite)
        ' An existing style is returned opened for write with its settings untouched; a new style
        ' starts with default settings.
        If Not TabStyDic.Contains(StyNam) Then
            Dim TipTyp As New TableStyle()
            TabStyDic.SetAt(StyNam, TipTyp)
            ActTrn.AddNewlyCreatedDBObject(TipTyp, True)
            Return TipTyp
        Else
            Dim OidTipTyp As ObjectId = TabStyDic(StyNam)
            Return OidTipTyp.GetObject(OpenMode.ForWrite)
        End If
    End Function

    '''<summary>
    '''  Update database table style dictionary.
    ''' </summary>
    ''' <param name="DatBas">The database containing the table style dictions.</param>
    ''' <param name="IncXrf">Includes dicitonary from xrfs if true.</param>
    ''' <remarks></remarks>
    Public Function TableStyleDictionary(ByRef DatBas As Database, IncXrf As Boolean) As Dictionary(Of String, ObjectId)
        TableStyleDictionary = New Dictionary(Of String, ObjectId)
        Dim TblStySor As DBDictionary = DatBas.TableStyleDictionaryId.GetObject(OpenMode.ForRead)
        For Each TblStyDes As DictionaryEntry In TblStySor
            Dim TblSty As TableStyle = TblStyDes.Value.GetObject(OpenMode.ForRead)
            If Not TblSty.IsErased Then
                Dim Flag As Boolean = True
                If InStr(TblSty.Name, "|") > 0 And Not IncXrf Then Flag = False
                ' Keys are upper-cased into a case-sensitive dictionary, so lookups must use
                ' upper-case names.
                If Flag Then TableStyleDictionary.Add(TblSty.Name.ToUpper, TblSty.ObjectId)
            End If
        Next
    End Function

#End Region

#Region "Textstyle Related Routines"
    ''' <summary>
    '''   Adds a new text style to the textstyle table.
    ''' </summary>
    ''' <param name="DatBas">Database containing the StyNam.</param>
    ''' <param name="StyNam">The requested style name.</param>
    ''' <param name="FntNam">The font file.</param>
    ''' <param name="FntBld">True is font bold.</param>
    ''' <param name="FntIta">True is font italic.</param>
    ''' <returns>The new style ObjectId if succesful.</returns>
    ''' <remarks></remarks>
    Public Function StyleAdd(ByRef DatBas As Database, StyNam As String, FntNam As String, Optional FntBld As Boolean = False, Optional FntIta As Boolean = False) As ObjectId
        StyleAdd = ObjectId.Null
        Dim FnxTbl As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForWrite)
        ' When the style already exists, Null is returned rather than the existing id.
        If Not FnxTbl.Has(StyNam) Then

            Using FntRcd As New TextStyleTableRecord
                FntRcd.Name = StyNam
                ' Only this exact spelling is mapped to the font family name with spaces; other
                ' spellings pass through unchanged.
                If FntNam = "TimesNewRoman" Then FntNam = "Times New Roman"
                ' The two zero arguments are the character set and the pitch and family values
                ' passed to FontDescriptor.
                FntRcd.Font = New FontDescriptor(FntNam, FntBld, FntIta, 0, 0)
                FnxTbl.Add(FntRcd)
                ActTrn.AddNewlyCreatedDBObject(FntRcd, True)
                StyleAdd = FntRcd.ObjectId
            End Using
        End If
    End Function

    ''' <summary>
    '''   Get textstyle ObjectId dictionary for the database.
    ''' </summary>
    ''' <param name="DatBas">The database to be considered.</param>
    ''' <param name="IncXrf">Checked external reference if true.</param>
    ''' <returns>The texstyle to ObjectId dictionary.</returns>
    ''' <remarks></remarks>
    Public Function StyleDictionary(ByRef DatBas As Database, Optional IncXrf As Boolean = False) As Dictionary(Of String, ObjectId)
        StyleDictionary = New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        Dim FnxTbl As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForRead)
        For Each Oid As ObjectId In FnxTbl
            Dim FntRcd As TextStyleTableRecord = Oid.GetObject(OpenMode.ForRead)
            If Not FntRcd.IsErased Then
                ' Text styles that hold shape files are excluded from both the dictionary and the
                ' list.
                If Not FntRcd.IsShapeFile Then
                    Dim Flag As Boolean = True
                    If InStr(FntRcd.Name, "|") > 0 And Not IncXrf Then Flag = False
                    ' Keys are upper-cased even though the dictionary already ignores case, so
                    ' returned keys never keep their table spelling.
                    If Flag Then StyleDictionary.Add(FntRcd.Name.ToUpper, Oid)
                End If
            End If
        Next
    End Function

    '''<summary>
    '''  Return a list of text style names.
    ''' </summary>
    ''' <param name="IncXrf">Includes text styles in external references if true.</param>
    ''' <returns>Textstyle name list.</returns>
    ''' <remarks></remarks>

    Public Function StyleList(ByRef DatBas As Database, IncXrf As Boolean) As List(Of String)
        StyleList = New List(Of String)
        Dim FnxTbl As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForRead)
        For Each Oid As ObjectId In FnxTbl
            Dim FntRcd As TextStyleTableRecord = Oid.GetObject(OpenMode.ForRead)
            If Not FntRcd.IsErased Then
                If Not FntRcd.IsShapeFile Then
                    Dim Flag As Boolean = True
                    If InStr(FntRcd.Name, "|") > 0 And Not IncXrf Then Flag = False
                    ' Names are returned upper-cased and in table order, not sorted.
                    If Flag Then StyleList.Add(FntRcd.Name.ToUpper)
                End If
            End If
        Next

    End Function
#End Region

#Region "View Related Routines"
    ''' <summary>
    ''' Returns a list of View names defined in the active drawing.
    ''' </summary>
    ''' <param name="DatBas">The database containing the view dictionary.</param>
    ''' <returns>The view name list.</returns>
    ''' <remarks></remarks>
    Public Function ViewList(ByRef DatBas As Database) As List(Of String)
        ViewList = New List(Of String)
        Dim ViwTbl As ViewTable = DatBas.ViewTableId.GetObject(OpenMode.ForRead)
        For Each Oid As ObjectId In ViwTbl
            Using ViwRcd As ViewTableRecord = Oid.GetObject(OpenMode.ForRead)
                ' Paper space views are left out, so only model space view names are listed.
                If Not ViwRcd.IsPaperspaceView Then ViewList.Add(ViwRcd.Name)
            End Using
        Next
    End Function

    ''' <summary>
    ''' Returns the ViewTableRecord of the named vie if found.
    ''' </summary>
    ''' <param name="DatBas">The database containing the view of interest.</param>
    ''' <param name="VueNam">The view name of interest.</param>
    ''' <returns>The view table record if found, else nothing.</returns>
    ''' <remarks></remarks>
    Public Function ViewByName(ByRef DatBas As Database, VueNam As String) As ViewTableRecord
        ViewByName = Nothing
        Dim ViwTbl As ViewTable = DatBas.ViewTableId.GetObject(OpenMode.ForRead)
        For Each Oid As ObjectId In ViwTbl
            Using ViwRcd As ViewTableRecord = Oid.GetObject(OpenMode.ForRead)
                If ViwRcd.Name.ToUpper = VueNam.ToUpper Then
                    ViewByName = ViwRcd : Exit Function
                End If
            End Using
        Next
    End Function
#End Region

#Region "Non API Routine"
    ''' <summary>
    ''' Get list of blck names.
    ''' </summary>
    ''' <param name="DatBas">The database containing the block table.</param>
    ''' <param name="IncXrf">Includes blocks imported from xrfs if true.</param>
    ''' <param name="AttReq">Attribute definitions must be present if true.</param>
    ''' <returns>List of object Ids.</returns>

    Private Function ValidBlocks(DatBas As Database, IncXrf As Boolean, Optional AttReq As Boolean = False) As List(Of ObjectId)
        ValidBlocks = New List(Of ObjectId)
        Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
        For Each Blkid As ObjectId In BlkTbl
            Dim Btr As BlockTableRecord = Blkid.GetObject(OpenMode.ForRead)
            ' Layout blocks such as model and paper space are never returned, whatever the flags
            ' are.
            If Not Btr.IsLayout Then   'Check if part of a layout 
                Dim Flag As Boolean = True
                ' This name is compared case-insensitively, but the "$", "A$C" and "*" prefix
                ' tests are case-sensitive StartsWith calls.
                If Btr.Name.ToUpper = "ADCADD_ZZ" Then
                    Flag = False                                    'Remove blocks
                ElseIf Btr.Name.StartsWith("$") Then
                    Flag = False                                    'Remove blocks for internal use
                ElseIf Btr.Name.StartsWith("A$C") Then
                    Flag = False                                    'Remove blocks for internal use
                ElseIf Btr.Name.StartsWith("*T") Then
                    Flag = False                                    'Remove Temp blocks
                ElseIf Btr.Name.StartsWith("*") AndAlso Not Btr.IsDynamicBlock Then
                    Flag = False                                    'Remove anonymous blocks not dynamic
                ElseIf Not IncXrf AndAlso Btr.IsFromExternalReference Then
                    Flag = False                                    'Removed xrfs if they exist
                ElseIf Not IncXrf AndAlso Btr.IsFromOverlayReference Then
                    Flag = False                                    'Removed all overlay references
                ElseIf AttReq AndAlso Btr.HasAttributeDefinitions = False Then
                    Flag = False                                    'Remove blocks without attribute definitions
                End If
                If Flag Then ValidBlocks.Add(Blkid)
            End If
        Next
    End Function

#End Region

#Region "XtNotUsed"

#End Region

#Region "Nested ENUM Declaration"
    Public Enum PurgeLevel
        Standard = 1
        Moderate = 2
        Aggressive = 3
    End Enum

#End Region

End Module
