' Stores and loads borehole logs, each made of a header of key/value pairs and a table of strata
' rows. In a drawing, GetBoreData and SetBoreData keep the rows in an Xrecord under a named
' sub-dictionary of an entity's extension dictionary. GetBoreHead reads header fields from XData
' registered under GeoDatNam on block references, and CoresInDrawing uses that same XData to find
' every tagged insert. On disk, CoreProRead parses either a fixed-width binary version 2.0 file or
' a line-based version 3.0 text file, while CoreProWrite always writes 3.0. Every stored form
' joins fields with the "¦" character, and strata definition tables get their own line-based read
' and write.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports DotNetSupp.GenStrings

Module GeoBoreSupport
    ''' <summary>
    ''' Key of the sub-dictionary inside an entity's extension dictionary that holds the bore
    ''' Xrecord; GetBoreData and SetBoreData must use the same key to find each other's data.
    ''' </summary>
    Private DicNam As String = "DSMW_GEOBOREDICT"
    ''' <summary>
    ''' Key of the single Xrecord in that sub-dictionary. It holds four header entries (version, row
    ''' count, column count, column names) followed by one entry per row.
    ''' </summary>
    Private PriRec As String = "BOREDATA"
    ''' <summary>
    ''' Registered application name of the header XData on bore block references; GetBoreHead reads
    ''' it and CoresInDrawing filters the drawing on it.
    ''' </summary>
    Public GeoDatNam As String = "DSMW_GEOBOREDATA"
#Region "CoreProSupport"
    ''' <summary>
    ''' Rebuilds the table that SetBoreData stored on the entity. The result has no columns when the
    ''' entity has no extension dictionary, sub-dictionary or Xrecord, or when the record has fewer
    ''' than four entries.
    ''' </summary>
    Public Function GetBoreData(PrcOid As ObjectId) As System.Data.DataTable
        Dim HolDat As New System.Data.DataTable
        Using sEnt As Entity = CType(PrcOid.GetObject(OpenMode.ForRead), Entity)
            Dim ExtDic As ObjectId = sEnt.ExtensionDictionary
            If Not ExtDic.IsNull Then
                ' The False argument means an erased extension dictionary is not opened.
                Using ExtDicObj As DBDictionary = CType(ExtDic.GetObject(OpenMode.ForWrite, False), DBDictionary)
                    If ExtDicObj.Contains(DicNam) Then
                        Dim BorDic As DBDictionary = CType(ExtDicObj.GetAt(DicNam).GetObject(OpenMode.ForRead), DBDictionary)
                        If BorDic.Contains(PriRec) Then
                            Dim BorRec As Xrecord = CType(BorDic.GetAt(PriRec).GetObject(OpenMode.ForRead), Xrecord)
                            Dim DatLim As New List(Of String)
                            ' Every TypedValue is flattened to its string form, so all values
                            ' arrive as text whatever their group code.
                            For Each dxTyp As TypedValue In BorRec.Data
                                DatLim.Add(dxTyp.Value.ToString)
                            Next
                            If DatLim.Count > 3 Then
                                'get header structure
                                Dim DatVers As Integer = SplitLast(DatLim(0), "¦")
                                Dim DatRows As Integer = SplitLast(DatLim(1), "¦")
                                Dim DatCols As Integer = SplitLast(DatLim(2), "¦")
                                Dim ColNams As String = DatLim(3)
                                Dim ColNamLis As New List(Of String)(ColNams.Split("¦"))
                                'setup columns
                                For Each ColNamNxt As String In ColNamLis
                                    Dim ColNamTst As String = ColNamNxt.ToUpper
                                    Select Case ColNamTst
                                        Case "THICK", "DEPTH", "ELEVATION"
                                            HolDat.Columns.Add(ColNamNxt, GetType(Double))
                                        Case Else
                                            HolDat.Columns.Add(ColNamNxt, GetType(String))
                                    End Select
                                Next
                                'populate rows
                                For RowIdx As Integer = 1 To DatRows
                                    Dim rPnt As DataRow = HolDat.NewRow
                                    ' Row i is entry 3 + i, because entries 0 to 2 are counts and
                                    ' entry 3 holds the names. With DatRows = 2, the rows are
                                    ' entries 4 and 5; if the record holds fewer lines than
                                    ' DatRows says, the index throws.
                                    Dim DatStr As String = DatLim(3 + RowIdx)
                                    Dim ColDatLis As New List(Of String)(DatStr.Split("¦"))
                                    'extend column list to match columns
                                    For ExtIdx As Integer = ColDatLis.Count To DatCols - 1
                                        ColDatLis.Add("")
                                    Next
                                    'populate columns
                                    For ColIdx As Integer = 1 To DatCols
                                        ' An empty field stays DBNull in a String column but
                                        ' becomes 0.0 in a Double column, so a blank Thick reads
                                        ' back as zero. Non-empty text is converted by the
                                        ' DataTable to the column type, and non-numeric text in a
                                        ' Double column throws.
                                        If ColDatLis(ColIdx - 1) = "" Then
                                            If HolDat.Columns(ColIdx - 1).DataType Is GetType(Double) Then
                                                rPnt.Item(ColIdx - 1) = 0.0
                                            End If
                                        Else
                                            rPnt.Item(ColIdx - 1) = ColDatLis(ColIdx - 1)
                                        End If
                                    Next
                                    HolDat.Rows.Add(rPnt)
                                Next
                            End If
                        End If
                    End If
                End Using
            End If
        End Using
        Return HolDat
    End Function
    ''' <summary>
    ''' The cast assumes the id belongs to a block reference. Entries that are not ASCII strings,
    ''' such as the application name, are skipped, and the result is an empty dictionary when no
    ''' GeoDatNam XData exists.
    ''' </summary>
    Public Function GetBoreHead(PrcOid As ObjectId) As Dictionary(Of String, String)
        GetBoreHead = New Dictionary(Of String, String)
        Dim sEnt As BlockReference = CType(PrcOid.GetObject(OpenMode.ForRead), BlockReference)
        Dim eDatTbl As ResultBuffer = sEnt.GetXDataForApplication(GeoDatNam)
        If eDatTbl IsNot Nothing Then
            Dim eDatNam As String
            For Each eTypVal As TypedValue In eDatTbl
                Select Case eTypVal.TypeCode
                    Case DxfCode.ExtendedDataAsciiString
                        eDatNam = eTypVal.Value.ToString
                        ' Each string needs at least one ¦; a string without one makes the index 1
                        ' lookup throw.
                        Dim HdrLis As New List(Of String)(eDatNam.Split("¦"))
                        ' Each string holds "key¦value". Text after a second ¦ is dropped, and of a
                        ' repeated key (a header field named NAME) the first value is kept.
                        If Not GetBoreHead.ContainsKey(HdrLis(0)) Then GetBoreHead.Add(HdrLis(0), HdrLis(1))
                End Select
            Next
        End If
    End Function
    ''' <summary>
    ''' Blank table with the default bore layout. Its three Double columns carry the names that
    ''' GetBoreData also types as Double, so a table stored and reloaded keeps those types.
    ''' </summary>
    Public Function NewBoreEmpty() As System.Data.DataTable
        NewBoreEmpty = New System.Data.DataTable
        NewBoreEmpty.Columns.Add("Code", GetType(String))
        NewBoreEmpty.Columns.Add("Description", GetType(String))
        NewBoreEmpty.Columns.Add("Thick", GetType(Double))
        NewBoreEmpty.Columns.Add("Depth", GetType(Double))
        NewBoreEmpty.Columns.Add("Elevation", GetType(Double))
        NewBoreEmpty.Columns.Add("Strata", GetType(String))
        NewBoreEmpty.Columns.Add("Split", GetType(String))
        NewBoreEmpty.Columns.Add("Comment", GetType(String))
    End Function
    ''' <summary>
    ''' Builds a table from name-to-type pairs. "DOUBLE" and "LONG", in any case, select numeric
    ''' types and any other type text yields String; columns follow the dictionary's enumeration
    ''' order.
    ''' </summary>
    Public Function NewBoreFields(ColDic As Dictionary(Of String, String)) As System.Data.DataTable
        NewBoreFields = New System.Data.DataTable
        For Each ColKvp As KeyValuePair(Of String, String) In ColDic
            Select Case ColKvp.Value.ToUpper
                Case "DOUBLE"
                    NewBoreFields.Columns.Add(ColKvp.Key, GetType(Double))
                Case "LONG"
                    NewBoreFields.Columns.Add(ColKvp.Key, GetType(Long))
                Case Else
                    NewBoreFields.Columns.Add(ColKvp.Key, GetType(String))
            End Select
        Next
    End Function
    ''' <summary>
    ''' Serializes the table into the entity's bore Xrecord, creating the extension dictionary,
    ''' sub-dictionary and Xrecord when missing and replacing any old data. All entries are
    ''' DxfCode.Text in the layout GetBoreData parses. Returns True after writing, and exceptions
    ''' propagate to the caller.
    ''' </summary>
    Public Function SetBoreData(PrcOid As ObjectId, HolDat As System.Data.DataTable) As Boolean
        SetBoreData = False
        Using BorLis As New ResultBuffer
            BorLis.Add(New TypedValue(DxfCode.Text, "DataVers¦1"))
            BorLis.Add(New TypedValue(DxfCode.Text, "DataRows¦" & HolDat.Rows.Count.ToString))
            BorLis.Add(New TypedValue(DxfCode.Text, "DataCols¦" & HolDat.Columns.Count.ToString))
            'make column names string
            Dim ColStr As String = ""
            For Each hChnClm As System.Data.DataColumn In HolDat.Columns
                ' Joins the column names, so columns Code and Thick give "Code¦Thick".
                ColStr &= IIf(ColStr.Length > 0, "¦", "") & hChnClm.ColumnName
            Next
            BorLis.Add(New TypedValue(DxfCode.Text, ColStr))
            For Each hChnRow As DataRow In HolDat.Rows
                Dim RowStr As String = ""
                For Each RowDatObj As Object In hChnRow.ItemArray
                    ' DBNull becomes empty text so that later fields keep their positions;
                    ' GetBoreData turns it back into DBNull or 0.0. Other values go through & and
                    ' take their default string form, so Doubles follow the current culture's
                    ' format.
                    If IsDBNull(RowDatObj) Then
                        RowDatObj = ""
                    End If
                    RowStr = RowStr & IIf(RowStr.Length > 0, "¦", "") & RowDatObj
                Next
                BorLis.Add(New TypedValue(DxfCode.Text, RowStr))
            Next
            'open entity for write
            Dim EdtEnt As Entity = CType(PrcOid.GetObject(OpenMode.ForWrite), Entity)
            'get extension dictionary
            Dim ExtDic As ObjectId = EdtEnt.ExtensionDictionary
            ' An entity without an extension dictionary gets one here, which requires the entity
            ' to be open for write as it is above.
            If ExtDic.IsNull Then
                EdtEnt.CreateExtensionDictionary()
                ExtDic = EdtEnt.ExtensionDictionary
            End If
            ' ObjectId.GetObject needs an active top transaction, and the False argument skips an
            ' erased dictionary.
            Using ExtDicObj As DBDictionary = CType(ExtDic.GetObject(OpenMode.ForWrite, False), DBDictionary)
                'get or create bore dictionary
                Dim BorDic As DBDictionary
                If ExtDicObj.Contains(DicNam) Then
                    BorDic = CType(ExtDicObj.GetAt(DicNam).GetObject(OpenMode.ForWrite), DBDictionary)
                Else
                    BorDic = New DBDictionary
                    ' A new object must be added to its owner before it is registered with the
                    ' transaction, or it is not committed with it.
                    ExtDicObj.SetAt(DicNam, BorDic)
                    'checkin object in transaction
                    ActTrn.AddNewlyCreatedDBObject(BorDic, True)
                End If
                'get or create hole data xrecord
                Dim BorRec As New Xrecord
                If BorDic.Contains(PriRec) Then
                    BorRec = CType(BorDic.GetAt(PriRec).GetObject(OpenMode.ForWrite), Xrecord)
                    BorRec.Data = BorLis
                Else
                    BorRec.Data = BorLis
                    BorDic.SetAt(PriRec, BorRec)
                    'checkin object in transaction
                    ActTrn.AddNewlyCreatedDBObject(BorRec, True)
                End If
                BorRec.Dispose()
                BorDic.Dispose()
            End Using
            SetBoreData = True
        End Using
    End Function
    ''' <summary>
    ''' Ensures the bore block definition exists in the active database, drawing it from vector
    ''' strings when it is missing. Returns True only when the block was created just now, and the
    ''' transaction is committed either way.
    ''' </summary>
    Public Function CoreBlockCheck() As Boolean
        CoreBlockCheck = False
        Using AcTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            'check if block is defined
            If Not BlockList(ActDbs, False, False).Contains(MapDefault.GeoBorBlk) Then
                Dim BlkOid As ObjectId = BlockAdd(ActDbs, MapDefault.GeoBorBlk)
                Dim BlkObj As BlockTableRecord = CType(BlkOid.GetObject(OpenMode.ForWrite), BlockTableRecord)
                Dim VecLis As New List(Of String)
                ' Each string is one instruction for SupExtBlockRec.AddStrings: a PO entry at the
                ' origin, two LC entries that differ only in their last value (0.25 and 0.50), and
                ' two TA entries tagged NAME and COLLAR at y = 1 and y = -1.
                VecLis.Add("PO,0,0.0,0.0")
                VecLis.Add("LC,0,0.0,0.0,0.25")
                VecLis.Add("LC,0,0.0,0.0,0.50")
                VecLis.Add("TA,0,0.0,1.0,NAME,1.0,BC")
                VecLis.Add("TA,0,0.0,-1.0,COLLAR,1.0,TC")
                SupExtBlockRec.AddStrings(BlkObj, VecLis)
                CoreBlockCheck = True
            End If
            AcTrn.Commit()
        End Using
    End Function
    Public Function CoresInDrawing() As Dictionary(Of String, ObjectId)

        'returns a dictionary containing key=corename and value=objectid
        'drawing is searched for block references carrying XData GeoDatNam
        'result is placed in a sorted dictionary to assure no duplicates and to assure ascending order
        Dim CorLis As New SortedDictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        Dim SHPLis As New List(Of TypedValue)
        ' The filter keeps only block references that carry XData registered to GeoDatNam.
        SHPLis.Add(New TypedValue(DxfCode.Start, "INSERT"))
        SHPLis.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, GeoDatNam))
        Dim SelFil As New SelectionFilter(SHPLis.ToArray)
        Dim SHPSet As PromptSelectionResult = ActEdt.SelectAll(SelFil)
        If SHPSet.Status = PromptStatus.OK Then
            For Each ShpOid As ObjectId In SHPSet.Value.GetObjectIds
                Dim ShpBlkRef As BlockReference = CType(ShpOid.GetObject(OpenMode.ForRead), BlockReference)
                ' In the XData array, entry 0 is the application name and entry 1 the first data
                ' string. The core name is therefore taken from whichever "key¦value" field was
                ' written first, and XData holding only the application name makes this index
                ' throw.
                Dim XDatArr As Array = ShpBlkRef.GetXDataForApplication(GeoDatNam).AsArray
                Dim CorNam As String = SplitLast(CType(XDatArr(1), TypedValue).Value.ToString, "¦")
                If Not CorLis.ContainsKey(CorNam) Then
                    CorLis.Add(CorNam, ShpOid)
                End If
            Next
        End If
        Return ToDictionary(CorLis)
    End Function
    ''' <summary>
    ''' Fixed-width layouts that FileGet reads straight from version 2.0 binary files. The
    ''' VBFixedString sizes and the field order define the byte layout, so changing either misreads
    ''' every later field.
    ''' </summary>
    Private Structure cpVersionId
        <VBFixedString(10)> Public ReadWord As String
        <VBFixedString(6)> Public ReadVers As String
    End Structure
    ''' <summary>
    ''' Header that follows the version id; Items gives the number of cp20Record entries after it.
    ''' </summary>
    Private Structure cp20Header
        Public Items As Short
        <VBFixedString(12)> Public Core As String
        Public North As Double
        Public East As Double
        Public Collar As Single
        Public Depth As Single
        <VBFixedString(12)> Public Quad As String
        <VBFixedString(12)> Public County As String
        <VBFixedString(30)> Public Driller As String
        <VBFixedString(10)> Public DrillDate As String
        <VBFixedString(10)> Public PostDate As String
        <VBFixedString(8)> Public PostTime As String
        Public Index As Integer
        <VBFixedString(1)> Public Dlog As String
        <VBFixedString(1)> Public Qdat As String
        <VBFixedString(1)> Public Elog As String
        <VBFixedString(50)> Public Located As String
        <VBFixedString(50)> Public Comment As String
    End Structure
    ''' <summary>
    ''' One stratum record. CoreProRead copies Tcd through Comm into fixed columns and turns the
    ''' quality fields into optional columns.
    ''' </summary>
    Private Structure cp20Record
        <VBFixedString(4)> Public Tcd As String
        <VBFixedString(30)> Public Des As String
        Public Thk As Single
        Public Dep As Single
        Public Elv As Single
        <VBFixedString(8)> Public ISeam As String
        <VBFixedString(20)> Public Comm As String
        <VBFixedString(1)> Public Qtype As String
        Public Moist As Single
        Public Ash As Single
        Public Sulf As Single
        Public Btu As Short
        Public Np As Single
        Public Pa As Single
        Public Sdi As Single
        Public Mark As Short
    End Structure
    Public Function CoreProRead(FilNam As String, ByRef HdrDic As Dictionary(Of String, String), ByRef HolDat As System.Data.DataTable) As Boolean
        CoreProRead = False
        'empty container variables
        HdrDic.Clear()
        HolDat.Rows.Clear()
        HolDat.Columns.Clear()
        'determine file version
        Dim FilVers As String = ""
        Using LodStr As New StreamReader(FilNam, System.Text.Encoding.Default)
            ' The file is opened as text even for 2.0 binary files, because only the first two
            ' lines decide the version.
            If LodStr.ReadLine = "VERSION:" Then FilVers = LodStr.ReadLine
            LodStr.Close()
        End Using
        Select Case FilVers
            Case "2.0"
                'setup structure and fill with project
                Dim cpVersion As New cpVersionId
                Dim cpHeader As New cp20Header
                Dim cpRecord As New cp20Record
                ' FreeFile and FileOpen use a legacy VB file number, and the Finally block closes
                ' it even if a read throws.
                Dim LodStr As Integer = FreeFile()
                FileOpen(LodStr, FilNam, Microsoft.VisualBasic.OpenMode.Binary)
                Try
                ' The version structure is read only to move past the leading bytes, so that the
                ' header is read from the right position.
                FileGet(LodStr, cpVersion)
                FileGet(LodStr, cpHeader)
                'add header items
                HdrDic.Add("Name", cpHeader.Core.TrimEnd)
                HdrDic.Add("North", cpHeader.North.ToString)
                HdrDic.Add("East", cpHeader.East.ToString)
                HdrDic.Add("Collar", cpHeader.Collar.ToString)
                HdrDic.Add("County", cpHeader.County.TrimEnd)
                HdrDic.Add("Location", cpHeader.Located.TrimEnd)
                HdrDic.Add("Quad", cpHeader.Quad.TrimEnd)
                HdrDic.Add("Driller", cpHeader.Driller.TrimEnd)
                HdrDic.Add("DrillDate", cpHeader.DrillDate.TrimEnd)
                HdrDic.Add("Comments", cpHeader.Comment.TrimEnd)
                'work out address
                Dim RecAdr As Integer = Seek(LodStr)
                Dim QteLay As String = ""
                Dim HdrMoi As Double
                Dim HdrAsh As Double
                Dim HdrSul As Double
                Dim HdrBtu As Double
                Dim HdrPn As Double
                Dim HdrPa As Double
                Dim HdrSdi As Double
                ' Each quality value is summed over all records, and its column is added only if
                ' the total is above zero. For example, Ash values 0, 0 and 3.2 add "Ash", while
                ' all-zero Moisture is left out. Qtype letters are concatenated and tested with
                ' GenStrings.IsValid.
                For RecIdx As Integer = 1 To cpHeader.Items
                    FileGet(LodStr, cpRecord)
                    QteLay &= cpRecord.Qtype.Trim
                    HdrMoi += cpRecord.Moist
                    HdrAsh += cpRecord.Ash
                    HdrSul += cpRecord.Sulf
                    HdrBtu += cpRecord.Btu
                    HdrPn += cpRecord.Np
                    HdrPa += cpRecord.Pa
                    HdrSdi += cpRecord.Sdi
                Next
                Seek(LodStr, RecAdr)
                Dim ColStr As String = "Code¦Description¦Thick¦Depth¦Elevation¦Strata¦Comment"
                If GenStrings.IsValid(QteLay) Then ColStr &= "¦QualType"
                If HdrMoi > 0.0 Then ColStr &= "¦Moisture"
                If HdrAsh > 0.0 Then ColStr &= "¦Ash"
                If HdrSul > 0.0 Then ColStr &= "¦Sulfur"
                If HdrBtu > 0.0 Then ColStr &= "¦BTU"
                If HdrPn > 0.0 Then ColStr &= "¦NP"
                If HdrPa > 0.0 Then ColStr &= "¦PA"
                If HdrSdi > 0.0 Then ColStr &= "¦SDI"
                ' "*" carries each record's Mark so that every row can be filled the same way; the
                ' column is removed before returning.
                ColStr &= "¦*"
                ' All columns are String here, unlike the Double columns GetBoreData creates, so
                ' numbers are stored as their text.
                Dim ColLis As New List(Of String)(ColStr.Split("¦"))
                For Each ColStrCur As String In ColLis
                    HolDat.Columns.Add(ColStrCur, GetType(String))
                Next
                For RecIdx As Integer = 1 To cpHeader.Items
                    FileGet(LodStr, cpRecord)
                    Dim drNew As DataRow = HolDat.NewRow
                    drNew("Code") = cpRecord.Tcd.Trim
                    drNew("Description") = cpRecord.Des.Trim
                    drNew("Thick") = ToDouble(cpRecord.Thk.ToString)
                    drNew("Depth") = ToDouble(cpRecord.Dep.ToString)
                    drNew("Elevation") = ToDouble(cpRecord.Elv.ToString)
                    drNew("Strata") = cpRecord.ISeam.Trim
                    drNew("Comment") = cpRecord.Comm.Trim
                    If HolDat.Columns.Contains("QualType") Then drNew("QualType") = cpRecord.Qtype.Trim
                    If HolDat.Columns.Contains("Moisture") Then drNew("Moisture") = cpRecord.Moist.ToString
                    If HolDat.Columns.Contains("Ash") Then drNew("Ash") = cpRecord.Ash.ToString
                    If HolDat.Columns.Contains("Sulfur") Then drNew("Sulfur") = cpRecord.Sulf.ToString
                    If HolDat.Columns.Contains("BTU") Then drNew("BTU") = cpRecord.Btu.ToString
                    If HolDat.Columns.Contains("NP") Then drNew("NP") = cpRecord.Np.ToString
                    If HolDat.Columns.Contains("PA") Then drNew("PA") = cpRecord.Pa.ToString
                    If HolDat.Columns.Contains("SDI") Then drNew("SDI") = cpRecord.Sdi.ToString
                    drNew.Item("*") = cpRecord.Mark.ToString
                    HolDat.Rows.Add(drNew)
                Next
                CoreProRead = True
                Finally
                    FileClose(LodStr)
                End Try
            ' Version 3.0 is the layout CoreProWrite produces: "VERSION:", "3.0", a header count,
            ' that many "key¦value" lines, a row count, a column count, the column-name line, and
            ' then the row lines.
            Case "3.0"
                'open data linestream
                Using GeoSrc As New StreamReader(FilNam, System.Text.Encoding.Default)
                    'get tokens
                    Dim Sigtxt As String = GeoSrc.ReadLine
                    ' These two lines are the signature and version already checked above; reading
                    ' them only advances the stream.
                    Dim Vertxt As String = GeoSrc.ReadLine
                    ' The line is implicitly converted to Integer, so a non-numeric line throws.
                    Dim GenCnt As Integer = GeoSrc.ReadLine
                    For GenIdx As Integer = 1 To GenCnt
                        Dim GenNam As String = GeoSrc.ReadLine
                        Dim GenLis As String() = GenNam.Split("¦")
                        'add header items
                        HdrDic.Add(GenLis(0), GenLis(1))
                    Next
                    Dim HolCnt As Integer = GeoSrc.ReadLine
                    Dim ColCnt As Integer = GeoSrc.ReadLine
                    Dim ColStr As String = GeoSrc.ReadLine
                    Dim ColLis As New List(Of String)(ColStr.Split("¦"))
                    'setup dataset
                    For Each ColStrCur As String In ColLis
                        HolDat.Columns.Add(ColStrCur, GetType(String))
                    Next
                    For ColIdx As Integer = 1 To HolCnt
                        Dim HolDatVec As String = GeoSrc.ReadLine
                        Dim HolDatlis As String() = HolDatVec.Split("¦")
                        Dim drNew As DataRow = HolDat.NewRow
                        ' Only the first ColCnt fields are copied, and a row with fewer fields
                        ' throws on the index.
                        For ItmIdx As Integer = 1 To ColCnt
                            drNew(ItmIdx - 1) = HolDatlis(ItmIdx - 1)
                        Next
                        HolDat.Rows.Add(drNew)
                    Next
                    ' A column spelled "Stata" is renamed to "Strata" unless a "Strata" column
                    ' already exists, so that later lookups by "Strata" work.
                    If HolDat.Columns.Contains("Stata") Then
                        If Not HolDat.Columns.Contains("Strata") Then
                            HolDat.Columns.Item("Stata").ColumnName = "Strata"
                        End If
                    End If
                    GeoSrc.Close()
                    CoreProRead = True
                End Using
            Case Else
                'just return false for all the others
        End Select
        ' Drops the Mark column that 2.0 reads add. It also runs for unknown versions, where the
        ' table is already empty.
        If HolDat.Columns.Contains("*") Then HolDat.Columns.Remove("*")
    End Function
    ''' <summary>
    ''' Overwrites FilNam with the 3.0 layout that CoreProRead parses. With MakBak set, an existing
    ''' file is first copied to the same name with a ".bak" extension, replacing any earlier backup.
    ''' Returns True after writing, and I/O errors propagate.
    ''' </summary>
    Public Function CoreProWrite(FilNam As String, HdrDic As Dictionary(Of String, String), HolDat As System.Data.DataTable, Optional MakBak As Boolean = False) As Boolean
        Dim BakFil As String
        CoreProWrite = False
        'make backup if requested
        If MakBak = True Then
            If IO.File.Exists(FilNam) = True Then
                BakFil = IO.Path.ChangeExtension(FilNam, ".bak")
                IO.File.Delete(BakFil)
                IO.File.Copy(FilNam, BakFil)
            End If
        End If
        'open data linestream
        Using GeoSrc As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
            'write tokens
            GeoSrc.WriteLine("VERSION:")
            GeoSrc.WriteLine("3.0")
            GeoSrc.WriteLine(HdrDic.Count.ToString)
            For Each HdrKvp As KeyValuePair(Of String, String) In HdrDic
                ' CoreProRead splits these lines on ¦ and keeps only the first two parts, so a
                ' value containing ¦ is cut short when read back.
                GeoSrc.WriteLine(HdrKvp.Key & "¦" & HdrKvp.Value)
            Next
            GeoSrc.WriteLine(HolDat.Rows.Count.ToString)
            GeoSrc.WriteLine(HolDat.Columns.Count.ToString)
            'make column names string
            Dim ColStr As String = ""
            For Each hChnClm As System.Data.DataColumn In HolDat.Columns
                ColStr &= IIf(ColStr.Length > 0, "¦", "") & hChnClm.ColumnName
            Next
            GeoSrc.WriteLine(ColStr)
            For Each hChnRow As DataRow In HolDat.Rows
                Dim RowStr As String = ""
                For Each RowDatObj As Object In hChnRow.ItemArray
                    Dim RowDatTxt As String = ""
                    ' DBNull becomes "" so that field positions are kept; other values are
                    ' implicitly converted to String.
                    If Not IsDBNull(RowDatObj) Then RowDatTxt = RowDatObj
                    RowStr &= IIf(RowStr.Length > 0, "¦", "") & RowDatTxt
                Next
                GeoSrc.WriteLine(RowStr)
            Next
            'clean up
            GeoSrc.Close()
            ' Returning inside the Using still disposes the writer.
            Return True
        End Using
    End Function
    Public Function StrataTableGet(FilNam As String) As System.Data.DataTable
        'get datatable
        StrataTableGet = New System.Data.DataTable
        StrataTableGet.TableName = "Strata"
        StrataTableGet.Columns.Add("Code", GetType(String))
        StrataTableGet.Columns.Add("Strata", GetType(String))
        StrataTableGet.Columns.Add("Fill", GetType(String))
        StrataTableGet.Columns.Add("Color", GetType(String))
        StrataTableGet.Columns.Add("Scale", GetType(Single))
        StrataTableGet.Columns.Add("Angle", GetType(String))
        StrataTableGet.Columns.Add("Layer", GetType(String))
        StrataTableGet.Columns.Add("Material", GetType(String))
        StrataTableGet.Columns.Add("Highlight", GetType(String))
        If IO.File.Exists(FilNam) Then
            'load stratadef.sig
            Using Instrm As New StreamReader(FilNam, System.Text.Encoding.Default)
                Dim Sigtxt As String = Instrm.ReadLine
                Dim VecCnt As Integer = Instrm.ReadLine
                For RecIdx As Integer = 1 To VecCnt
                    Dim TbVec As String = Instrm.ReadLine
                    Dim Rwlis As String() = TbVec.Split("¦")
                    Dim drNew As DataRow = StrataTableGet.NewRow
                    Dim ColCnt = StrataTableGet.Columns.Count
                    For ItmIdx As Integer = 1 To ColCnt
                        ' When a line has fewer fields than the table has columns, the index
                        ' throws, the error is swallowed and the cell stays DBNull. Text that
                        ' cannot become a Single in Scale is handled the same way.
                        Try
                            drNew(ItmIdx - 1) = Rwlis(ItmIdx - 1)
                        Catch ex As System.Exception
                            'just keep going
                        End Try

                    Next
                    ' For files whose signature starts with this prefix, a present Scale is
                    ' multiplied by 10, so 0.5 becomes 5.0. Files written by StrataTablePut carry
                    ' a different signature and are left unchanged.
                    If Sigtxt.StartsWith("CorePro") AndAlso Not IsDBNull(drNew("Scale")) Then
                        drNew("Scale") *= 10.0
                    End If
                    StrataTableGet.Rows.Add(drNew)
                Next
                Instrm.Close()
            End Using
        End If
    End Function
    ''' <summary>
    ''' Uses the same column names as StrataTableGet, but Color is Long and Angle is Short here,
    ''' while StrataTableGet types both as String.
    ''' </summary>
    Public Function StrataTableNew() As System.Data.DataTable
        StrataTableNew = New System.Data.DataTable
        StrataTableNew.TableName = "Strata"
        StrataTableNew.Columns.Add("Code", GetType(String))
        StrataTableNew.Columns.Add("Strata", GetType(String))
        StrataTableNew.Columns.Add("Fill", GetType(String))
        StrataTableNew.Columns.Add("Color", GetType(Long))
        StrataTableNew.Columns.Add("Scale", GetType(Single))
        StrataTableNew.Columns.Add("Angle", GetType(Short))
        StrataTableNew.Columns.Add("Layer", GetType(String))
        StrataTableNew.Columns.Add("Material", GetType(String))
        StrataTableNew.Columns.Add("Highlight", GetType(String))
    End Function
    ''' <summary>
    ''' Writes the layout that StrataTableGet reads: a signature line, the row count, and then each
    ''' row's values ¦-joined in column order. Because this signature lacks the prefix checked on
    ''' load, the Scale ×10 step is not applied on reading it back.
    ''' </summary>
    Public Sub StrataTablePut(FilNam As String, DatTbl As System.Data.DataTable)
        'write stratadef.sig
        Using OutTxt As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
            OutTxt.WriteLine("MapWorks Strata Table 3.0")
            OutTxt.WriteLine(DatTbl.Rows.Count.ToString)
            For RwPtr As Integer = 0 To DatTbl.Rows.Count - 1
                Dim RwWrkStr As String = ""
                For ItmIdx As Integer = 0 To DatTbl.Rows(RwPtr).ItemArray.Length - 1
                    Dim OutDatObj As Object = DatTbl.Rows(RwPtr).Item(ItmIdx)
                    Dim OutDatTxt As String = ""
                    ' DBNull becomes "" to keep field positions. On reload, an empty Scale cannot
                    ' be converted to Single and stays DBNull.
                    If Not IsDBNull(OutDatObj) Then OutDatTxt = OutDatObj
                    RwWrkStr &= IIf(RwWrkStr.Length > 0, "¦", "") & OutDatTxt
                Next
                OutTxt.WriteLine(RwWrkStr)
            Next
            OutTxt.Close()
        End Using
    End Sub
#End Region

End Module
