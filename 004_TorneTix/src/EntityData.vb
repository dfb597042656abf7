' Reads, writes and reshapes per-entity attribute data in the active drawing through three stores:
' extended data under one registered application, Map object data tables, and AEC property sets.
' Nearly every routine takes a key whose first two characters choose the store ("XD", "OD" or
' "PS"), followed by a separator and then the table name from the fourth character on, and
' branches on that kind with Select Case. Data moves out and back in as DataTables keyed by an
' uppercase hexadecimal Handle column (GetDataTable and SetDataTable) or as per-entity
' name-to-text dictionaries (GetDataDict and SetDataDict). TableList, GetDescriptions,
' GetObjectIds and FieldList discover which keys, entities and fields exist, and the Field and
' Table routines change structure. Objects are opened with ObjectId.GetObject and new objects are
' registered with the shared ActTrn, so callers must run these routines inside an active
' transaction on the drawing behind ActDbs and ActEdt.
Imports Autodesk.Aec.PropertyData
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Gis.Map
Imports Autodesk.Gis.Map.ObjectData
Imports DotNetSupp
Imports System.IO
Imports System.Collections.Specialized

Public Module EntityData
    ''' <summary>
    ''' Registered application name that holds all XD data. GetDataTable, Initialize, TableList,
    ''' TableRemove and GetDescriptions use this field. The GetExtended and SetExtended calls pass
    ''' the same text as a literal, so changing this value alone would make the two groups read
    ''' different xdata.
    ''' </summary>
    Private XdaNam As String = "DSMW_XDATA"

#Region "Data Table"
    ''' <summary>
    ''' Builds a property set key by adding the "PS" prefix and separator and upper-casing the name,
    ''' so "walls" gives "PS¦WALLS". It never produces XD or OD keys.
    ''' </summary>
    Public Function DataTableKey(TblNam As String) As String
        Dim DatKey As String = ""
        DatKey = "PS¦" & TblNam.ToUpper
        Return DatKey
    End Function
    ''' <summary>
    ''' Builds one DataTable for a key over the given entities and sets its TableName back to kind,
    ''' separator and table name so the result can be passed to SetDataTable. Each populated row
    ''' starts with a Handle cell holding the entity handle in uppercase hex; handle 4242, for
    ''' example, is written as "1092". ExiOnl is only consulted by the PS branch.
    ''' </summary>
    Public Function GetDataTable(DatKey As String, OidLst As List(Of ObjectId), Optional ExiOnl As Boolean = False) As DataTable
        Dim DatDat As New DataTable
        ' The key is split by position, not by searching for the separator: "OD¦Parcels" gives
        ' kind "OD" and name "Parcels", and the character at index 2 is skipped unchecked. A key
        ' shorter than two characters makes Substring throw.
        Dim DatKnd As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)
        Select Case DatKnd
            Case "XD" 'GetDataTable - Read Extended Data
                ' The XD branch runs only when the application name is registered. Otherwise the
                ' method returns a table with no columns and no TableName. The table name in the
                ' key is used only to label the result, because the values always come from
                ' XdaNam.
                Dim RegApp As RegAppTable = ActDbs.RegAppTableId.GetObject(OpenMode.ForRead)
                If RegApp.Has(XdaNam) Then
                    Dim XDatTbl As New DataTable
                    XDatTbl.Columns.Add("Handle", GetType(String))
                    ' First pass over every entity: it gathers the union of all field names into
                    ' columns before any row is written, so entities carrying different fields
                    ' still share one schema.
                    For Each ObjOid As ObjectId In OidLst
                        Dim Ent As Entity = ObjOid.GetObject(OpenMode.ForRead)
                        Dim ObjXda = Ent.GetXDataForApplication(XdaNam)
                        If Not ObjXda Is Nothing Then
                            ' The values are copied into an array before the ResultBuffer is
                            ' disposed, and both passes below read that array.
                            Dim ValArr As Array = ObjXda.AsArray
                            ObjXda.Dispose()
                            If ValArr.Length > 0 Then
                                For Each RbfVal As Autodesk.AutoCAD.DatabaseServices.TypedValue In ValArr
                                    If RbfVal.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                        Dim ValTxt As String = RbfVal.Value
                                        ' Each text entry is expected as "Name¦Value". IndDel > 0
                                        ' skips entries with no separator or an empty name, so
                                        ' "Width¦2.5" gives column WIDTH and value "2.5", while
                                        ' "¦x" and "Width" are ignored.
                                        Dim IndDel As Integer = ValTxt.IndexOf("¦")
                                        If IndDel > 0 Then
                                            ' Names are upper-cased so that "Width" and "WIDTH" on
                                            ' different entities merge into a single column.
                                            Dim ColNam As String = ValTxt.Substring(0, IndDel).ToUpper
                                            If Not XDatTbl.Columns.Contains(ColNam) Then XDatTbl.Columns.Add(ColNam, GetType(String))
                                        End If
                                    End If
                                Next
                                ' A row is added only for entities that actually carry xdata for
                                ' the application. Entities without it get no row at all.
                                Dim DatRow As DataRow
                                DatRow = XDatTbl.Rows.Add
                                DatRow("Handle") = ObjOid.Handle.Value.ToString("X")
                                For Each RbfVal As Autodesk.AutoCAD.DatabaseServices.TypedValue In ValArr
                                    If RbfVal.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                        Dim ValTxt As String = RbfVal.Value
                                        Dim IndDel As Integer = ValTxt.IndexOf("¦")
                                        If IndDel > 0 Then
                                            ' The second pass keeps the original case of the name.
                                            ' DataTable column lookup by name falls back to a
                                            ' case-insensitive match, so "Width" still finds the
                                            ' WIDTH column. If the same name appears twice on one
                                            ' entity, the later value overwrites the earlier one.
                                            Dim ColNam As String = ValTxt.Substring(0, IndDel)
                                            Dim ColVal As String = ValTxt.Substring(IndDel + 1)
                                            DatRow(ColNam) = ColVal
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                    ' The all-text table is handed to GenDataTable.FieldAnalyze, and whatever
                    ' table that returns becomes the result. Only its TableName is set here.
                    DatDat = GenDataTable.FieldAnalyze(XDatTbl)
                    DatDat.TableName = "XD¦" & TblNam
                    XDatTbl.Clear()
                    XDatTbl = Nothing
                End If
            Case "OD" 'GetDataTable - Read Object Data
                ' The OD table is looked up by name in the active Map project. The Using block
                ' disposes the table wrapper once every entity has been read.
                DatDat.Columns.Add("Handle", GetType(String))
                Dim APP As MapApplication = HostMapApplicationServices.Application
                Dim OD_TBL As ObjectData.Table = APP.ActiveProject.ODTables.Item(TblNam)
                Using OD_TBL
                    Dim FDs As FieldDefinitions = OD_TBL.FieldDefinitions
                    For j As Integer = 0 To FDs.Count - 1
                        Dim FD As FieldDefinition = FDs(j)
                        ' Map field types are mapped to column types: Character and UnknownType
                        ' become String, Integer becomes Integer, Real becomes Double, and Point
                        ' becomes String because a DataTable has no point type. A field of any
                        ' other type gets no column.
                        Select Case FD.Type
                            Case Autodesk.Gis.Map.Constants.DataType.Character
                                DatDat.Columns.Add(FD.Name, GetType(String))
                            Case Autodesk.Gis.Map.Constants.DataType.Integer
                                DatDat.Columns.Add(FD.Name, GetType(Integer))
                            Case Autodesk.Gis.Map.Constants.DataType.Point
                                DatDat.Columns.Add(FD.Name, GetType(String))
                            Case Autodesk.Gis.Map.Constants.DataType.Real
                                DatDat.Columns.Add(FD.Name, GetType(Double))
                            Case Autodesk.Gis.Map.Constants.DataType.UnknownType
                                DatDat.Columns.Add(FD.Name, GetType(String))
                        End Select
                    Next
                    For Each Oid As ObjectId In OidLst
                        Dim ODRecs As ObjectData.Records = OD_TBL.GetObjectTableRecords(0, Oid, Autodesk.Gis.Map.Constants.OpenMode.OpenForRead, True)
                        Using ODRecs
                            ' Only entities with at least one record in this table get a row, so
                            ' the row count can be smaller than OidLst.
                            If ODRecs.Count > 0 Then
                                Dim DatRow As DataRow = DatDat.Rows.Add
                                DatRow("Handle") = Oid.Handle.Value.ToString("X")
                                ' Record values are paired with field definitions by position Fc.
                                ' If an entity has several records, they all write into the same
                                ' row and later records overwrite earlier ones.
                                For Each ODRec As Record In ODRecs
                                    For Fc As Integer = 0 To ODRec.Count - 1
                                        Dim MapVal As Utilities.MapValue = ODRec(Fc)
                                        Dim FldDef As ObjectData.FieldDefinition = FDs(Fc)
                                        ' The value is switched on its own Map type. Only the four
                                        ' listed types are copied, so a cell for any other type
                                        ' stays DBNull.
                                        Select Case MapVal.Type
                                            Case Autodesk.Gis.Map.Constants.DataType.Character
                                                DatRow(FldDef.Name) = MapVal.StrValue
                                            Case Autodesk.Gis.Map.Constants.DataType.Integer
                                                DatRow(FldDef.Name) = MapVal.Int32Value
                                            Case Autodesk.Gis.Map.Constants.DataType.Point
                                                ' Points are stored as text without parentheses, so
                                                ' a point whose text is "(1,2,0)" becomes "1,2,0".
                                                DatRow(FldDef.Name) = MapVal.Point.ToString.Replace("(", "").Replace(")", "")
                                            Case Autodesk.Gis.Map.Constants.DataType.Real
                                                DatRow(FldDef.Name) = MapVal.DoubleValue.ToString
                                        End Select
                                    Next
                                Next
                            End If
                        End Using 'ODRecs
                    Next
                End Using 'OD_TBL
                DatDat.TableName = "OD¦" & TblNam
            Case "PS" 'GetDataTable - Read Property Set
                ' The Handle column gets the caption "RO", and every property column below gets
                ' "RO" or "RW" from its definition's IsReadOnly. The captions therefore carry
                ' writability alongside the data.
                Dim AscCol As DataColumn = Nothing
                AscCol = DatDat.Columns.Add("Handle", GetType(String))
                AscCol.Caption = "RO"
                ' The definition is fetched by name from the drawing's property set definition
                ' dictionary, and its property list fixes the columns before any entity is read.
                Dim DictPs As New DictionaryPropertySetDefinitions(ActDbs)
                Dim PsdOid As ObjectId = DictPs.GetAt(TblNam)
                Dim EntPsd As PropertySetDefinition = PsdOid.GetObject(OpenMode.ForRead)
                ' Text, Integer, Real and TrueFalse properties get typed columns. Every other
                ' property type, including List, falls back to a String column.
                For Each DefNdx As PropertyDefinition In EntPsd.Definitions
                    Select Case DefNdx.DataType
                        Case Autodesk.Aec.PropertyData.DataType.Text
                            AscCol = DatDat.Columns.Add(DefNdx.Name, GetType(String))
                        Case Autodesk.Aec.PropertyData.DataType.Integer
                            AscCol = DatDat.Columns.Add(DefNdx.Name, GetType(Integer))
                        Case Autodesk.Aec.PropertyData.DataType.Real
                            AscCol = DatDat.Columns.Add(DefNdx.Name, GetType(Double))
                        Case Autodesk.Aec.PropertyData.DataType.TrueFalse
                            AscCol = DatDat.Columns.Add(DefNdx.Name, GetType(Boolean))
                        Case Else
                            AscCol = DatDat.Columns.Add(DefNdx.Name, GetType(String))
                    End Select
                    If Not AscCol Is Nothing Then
                        AscCol.Caption = IIf(DefNdx.IsReadOnly, "RO", "RW")
                    End If
                Next
                ' When OidLst is Nothing, no rows are built and the Handle column is removed,
                ' which leaves a schema-only table of property columns.
                If Not OidLst Is Nothing Then
                    For Each EntOid As ObjectId In OidLst
                        Dim Ent As Entity = EntOid.GetObject(OpenMode.ForRead)
                        Dim EntPsc As ObjectIdCollection = PropertyDataServices.GetPropertySets(Ent)
                        ' With ExiOnl True, only entities carrying at least one property set, of
                        ' any definition, get a row. With False, every entity in the list gets a
                        ' row even if it carries no data. IIf evaluates both arguments, which is
                        ' harmless here because neither has side effects.
                        If IIf(ExiOnl, EntPsc.Count > 0, True) Then
                            Dim DatRow As DataRow
                            DatRow = DatDat.Rows.Add
                            DatRow("Handle") = EntOid.Handle.Value.ToString("X")
                            For Each PsId As ObjectId In EntPsc
                                Dim psInst As PropertySet = PsId.GetObject(OpenMode.ForRead)
                                Dim psDef As PropertySetDefinition = psInst.PropertySetDefinition.GetObject(OpenMode.ForRead)
                                ' Sets of other definitions attached to the same entity are
                                ' skipped by comparing the definition name case-insensitively with
                                ' the requested name.
                                If CType(psDef, Autodesk.Aec.DatabaseServices.DictionaryRecord).Name.ToUpper.Equals(TblNam.ToUpper) Then
                                    For Each DefNdx As PropertyDefinition In psDef.Definitions
                                        If DatDat.Columns.Contains(DefNdx.Name) Then
                                            ' The value is read through the property's id within
                                            ' this set, then turned into text, and is converted
                                            ' back to a number for Real and Integer columns.
                                            Dim PropIdx As Integer = psInst.PropertyNameToId(DefNdx.Name)
                                            Dim PropVal As String = psInst.GetAt(PropIdx).ToString
                                            Select Case DefNdx.DataType
                                                Case Autodesk.Aec.PropertyData.DataType.Real
                                                    DatRow.Item(DefNdx.Name) = ToDouble(PropVal)
                                                Case Autodesk.Aec.PropertyData.DataType.Integer
                                                    DatRow.Item(DefNdx.Name) = ToInteger(PropVal)
                                                Case Autodesk.Aec.PropertyData.DataType.List
                                                    DatRow.Item(DefNdx.Name) = PropVal
                                                Case Autodesk.Aec.PropertyData.DataType.Text
                                                    If Not IsDBNull(PropVal) Then
                                                        DatRow.Item(DefNdx.Name) = PropVal
                                                    Else
                                                        DatRow.Item(DefNdx.Name) = ""
                                                    End If
                                            End Select
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                Else
                    DatDat.Columns.Remove("Handle")
                End If
                DatDat.TableName = "PS¦" & TblNam
        End Select
        Return DatDat
    End Function
    ''' <summary>
    ''' Writes a DataTable back to the store named by the key. Nothing happens and False is returned
    ''' unless the table has a Handle column. When it has one and the kind is XD, OD or PS, the
    ''' result is True.
    ''' </summary>
    Public Function SetDataTable(DatKey As String, DatTbl As DataTable) As Boolean
        Dim boAns As Boolean = False
        If DatTbl.Columns.Contains("Handle") Then
            Dim DatKnd As String = DatKey.Substring(0, 2)
            Dim TblNam As String = DatKey.Substring(3)
            Dim OidLst As List(Of ObjectId) = New List(Of ObjectId)
            ' Each row's Handle is turned into an ObjectId through ObjMix2Oid in row order. Two
            ' rows with the same handle produce the same id twice, so that entity is processed
            ' twice.
            For Each datRow As DataRow In DatTbl.Rows
                Dim Hanval As String = datRow.Item("Handle")
                Dim ObjOid As ObjectId = ObjMix2Oid(Hanval)
                OidLst.Add(ObjOid)
            Next
            Select Case DatKnd
                Case "XD"
                    For Each ObjOid As ObjectId In OidLst
                        ' The handle is re-derived from the ObjectId in hex and used in a Select
                        ' expression to find the row. The quoted value is safe because hex text
                        ' contains no quote characters.
                        Dim Handle As String = ObjOid.Handle.Value.ToString("X")
                        Dim Ent As Entity = ObjOid.GetObject(OpenMode.ForWrite)
                        Dim XdaOld As Dictionary(Of String, String) = Ent.GetExtended("DSMW_XDATA")
                        Dim DatLst() As DataRow = DatTbl.Select("Handle = '" & Handle & "'")
                        ' Values are applied only when exactly one row matches. With zero or
                        ' several matches the entity's existing dictionary is written back
                        ' unchanged.
                        If DatLst.Length = 1 Then
                            For Each DatCol As DataColumn In DatTbl.Columns
                                If Not DatCol.ColumnName.Equals("Handle") Then
                                    Dim ColVal As String = DatCol.ColumnName
                                    Dim ColTxt As String = ""
                                    ' A DBNull cell is stored as an empty string, so the field
                                    ' still exists on the entity with no value.
                                    If Not IsDBNull(DatLst(0).Item(ColVal)) Then ColTxt = DatLst(0).Item(ColVal)
                                    ' Existing fields absent from the table are kept, columns new
                                    ' to the entity are added, and shared ones are overwritten.
                                    ' This merges the row into the entity rather than replacing
                                    ' its data.
                                    If Not XdaOld.ContainsKey(ColVal) Then
                                        XdaOld.Add(ColVal, ColTxt)
                                    Else
                                        XdaOld.Item(ColVal) = ColTxt
                                    End If
                                End If
                            Next
                        End If
                        Ent.SetExtended(XdaOld, "DSMW_XDATA")
                    Next
                    boAns = True
                Case "OD" 'SetDataTable
                    ' A field definition list is built from the columns in column order, skipping
                    ' Handle. FldCnt gives each definition its position, so the first non-Handle
                    ' column becomes field 0.
                    Dim FldCnt As Integer = 0
                    Dim APP As MapApplication = HostMapApplicationServices.Application
                    Dim FDsNew As FieldDefinitions = APP.ActiveProject.MapUtility.NewODFieldDefinitions
                    For Each ColNew As DataColumn In DatTbl.Columns
                        If Not ColNew.ColumnName.Equals("Handle") Then
                            Dim FldDef As FieldDefinition = Nothing
                            ' The test uses the .NET type name. GetType(Integer).Name is "Int32",
                            ' so that label is the one that matches integer columns. Boolean
                            ' columns become Integer fields because object data has no boolean
                            ' type, and any unrecognised type becomes Character.
                            Select Case ColNew.DataType.Name
                                Case "Boolean"
                                    FldDef = Autodesk.Gis.Map.ObjectData.FieldDefinition.Create(ColNew.ColumnName, "", Autodesk.Gis.Map.Constants.DataType.Integer)
                                Case "Double"
                                    FldDef = Autodesk.Gis.Map.ObjectData.FieldDefinition.Create(ColNew.ColumnName, "", Autodesk.Gis.Map.Constants.DataType.Real)
                                Case "Integer", "Int32"
                                    FldDef = Autodesk.Gis.Map.ObjectData.FieldDefinition.Create(ColNew.ColumnName, "", Autodesk.Gis.Map.Constants.DataType.Integer)
                                Case "String"
                                    FldDef = Autodesk.Gis.Map.ObjectData.FieldDefinition.Create(ColNew.ColumnName, "", Autodesk.Gis.Map.Constants.DataType.Character)
                                Case Else
                                    FldDef = Autodesk.Gis.Map.ObjectData.FieldDefinition.Create(ColNew.ColumnName, "", Autodesk.Gis.Map.Constants.DataType.Character)
                            End Select
                            FDsNew.AddColumn(FldDef, FldCnt)
                            FldCnt += 1
                        End If
                    Next
                    ' The table is created from the new definitions only when it does not exist
                    ' yet. An existing table keeps its own fields, so columns it lacks are not
                    ' written below.
                    If Not APP.ActiveProject.ODTables.IsTableDefined(TblNam) Then APP.ActiveProject.ODTables.Add(TblNam, FDsNew, "Created by AlreMex C3DTools Convert", False)
                    Dim OD_Tbl As ObjectData.Table = APP.ActiveProject.ODTables.Item(TblNam)
                    Using OD_Tbl
                        For Each ObjOid As ObjectId In OidLst
                            Dim ODRecs As ObjectData.Records = OD_Tbl.GetObjectTableRecords(0, ObjOid, Autodesk.Gis.Map.Constants.OpenMode.OpenForWrite, True)
                            Using ODRecs
                                ' Only entities that have no record in the table receive a new
                                ' one. Entities that already carry a record are left untouched
                                ' even if the DataTable holds different values.
                                If ODRecs.Count = 0 Then
                                    Dim ODRec As Record = Record.Create
                                    OD_Tbl.InitRecord(ODRec)    ' init a record instance
                                    ' set a value into each field of the record instance
                                    Dim FDs As FieldDefinitions = OD_Tbl.FieldDefinitions
                                    ' Fields are filled in the table's own field order by looking
                                    ' up the same-named cell in the entity's row. When there is no
                                    ' single matching row or the cell is DBNull, the field keeps
                                    ' the value InitRecord gave it.
                                    For Fc As Integer = 0 To ODRec.Count - 1
                                        Dim MapVal As Utilities.MapValue = ODRec(Fc)
                                        Dim FldDef As ObjectData.FieldDefinition = FDs(Fc)
                                        Using FldDef
                                            Dim ObjHan As String = ObjOid.Handle.Value.ToString("X")
                                            Dim DatLst() As DataRow = DatTbl.Select("Handle = '" & ObjHan & "'")
                                            If DatLst.Length = 1 AndAlso Not IsDBNull(DatLst(0).Item(FldDef.Name)) Then
                                                Dim ValTxt As String = DatLst(0).Item(FldDef.Name)
                                                Select Case MapVal.Type
                                                    Case Autodesk.Gis.Map.Constants.DataType.Character
                                                        MapVal.Assign(ValTxt)
                                                    Case Autodesk.Gis.Map.Constants.DataType.Integer
                                                        MapVal.Assign(ToInteger(ValTxt))
                                                    Case Autodesk.Gis.Map.Constants.DataType.Point
                                                        Dim ODPnt As New Point3d
                                                        SupExtPoint3d.SetByString(ODPnt, ValTxt)
                                                        MapVal.Assign(ODPnt)
                                                    Case Autodesk.Gis.Map.Constants.DataType.Real
                                                        MapVal.Assign(ToDouble(ValTxt))
                                                End Select
                                            End If
                                        End Using
                                    Next
                                    ' The filled record is attached to the entity only after every
                                    ' field has been assigned.
                                    OD_Tbl.AddRecord(ODRec, ObjOid)
                                End If
                            End Using 'ODRecs
                        Next
                    End Using 'OD_Tbl
                    boAns = True
                Case "PS" 'SetDataTable - Create Property Set
                    ' The applies-to filter is the set of distinct runtime class names of the
                    ' target entities. Two polylines and a line, for example, give two names.
                    Dim NamCol As StringCollection = New StringCollection
                    For Each Oid As ObjectId In OidLst
                        If Not NamCol.Contains(Oid.ObjectClass.Name) Then NamCol.Add(Oid.ObjectClass.Name)
                    Next
                    ' A new definition is built from the DataTable on every call. It is stored
                    ' only if no definition with this name exists.
                    Dim EntPsd As New PropertySetDefinition
                    EntPsd.SetToStandard(ActDbs)
                    EntPsd.SubSetDatabaseDefaults(ActDbs)
                    EntPsd.Description = "Created by AlreMex C3DTools"
                    EntPsd.SetAppliesToFilter(NamCol, False)
                    For Each DatCol As DataColumn In DatTbl.Columns
                        If Not DatCol.ColumnName.Equals("Handle") Then
                            Dim EntDef As New PropertyDefinition
                            EntDef.SetToStandard(ActDbs)
                            EntDef.SubSetDatabaseDefaults(ActDbs)
                            EntDef.Name = DatCol.ColumnName
                            ' The column Caption becomes the property description. Tables produced
                            ' by GetDataTable carry "RO" or "RW" there.
                            EntDef.Description = DatCol.Caption
                            ' Columns are mapped to property types in the same way as in the OD
                            ' branch, except that Boolean maps to TrueFalse and unrecognised types
                            ' map to Text.
                            Select Case DatCol.DataType.Name
                                Case "Boolean"
                                    EntDef.DataType = Autodesk.Aec.PropertyData.DataType.TrueFalse
                                Case "Double"
                                    EntDef.DataType = Autodesk.Aec.PropertyData.DataType.Real
                                Case "Integer", "Int32"
                                    EntDef.DataType = Autodesk.Aec.PropertyData.DataType.Integer
                                Case "String"
                                    EntDef.DataType = Autodesk.Aec.PropertyData.DataType.Text
                                Case Else
                                    EntDef.DataType = Autodesk.Aec.PropertyData.DataType.Text
                            End Select
                            EntPsd.Definitions.Add(EntDef)
                        End If
                    Next
                    Dim DictPs As New DictionaryPropertySetDefinitions(ActDbs)
                    ' When a definition with this name already exists, nothing is attached and no
                    ' values are written, yet the method still returns True.
                    If Not DictPs.Has(TblNam, ActTrn) Then
                        ' The definition is added to the dictionary before it is registered with
                        ' the transaction. It needs an Id before AddPropertySet can reference it.
                        DictPs.AddNewRecord(TblNam, EntPsd)
                        ActTrn.AddNewlyCreatedDBObject(EntPsd, True)
                        For Each EntOid As ObjectId In OidLst
                            Dim Ent As Entity = ActTrn.GetObject(EntOid, OpenMode.ForWrite)
                            ' After the set is attached, every set on the entity is scanned and
                            ' only the one whose definition name equals TblNam exactly is filled.
                            ' This comparison is case-sensitive, unlike the read side.
                            PropertyDataServices.AddPropertySet(Ent, EntPsd.Id)
                            Dim EntPsc As ObjectIdCollection = PropertyDataServices.GetPropertySets(Ent)
                            For Each PsId As ObjectId In EntPsc
                                Dim psInst As PropertySet = PsId.GetObject(OpenMode.ForWrite)
                                Dim psDef As PropertySetDefinition = psInst.PropertySetDefinition.GetObject(OpenMode.ForWrite)
                                If psDef.Name = TblNam Then
                                    Dim psDat As PropertySetDataCollection = psInst.PropertySetData
                                    ' Data entries are paired with definitions by index. This
                                    ' relies on the set's data collection listing properties in
                                    ' the same order as the definition.
                                    For DatIdx As Integer = 0 To psDat.Count - 1
                                        Dim EntDef As PropertyDefinition = psDef.Definitions(DatIdx)
                                        Dim Handle As String = EntOid.Handle.Value.ToString("X")
                                        Dim datLst() As DataRow = DatTbl.Select("Handle = '" & Handle & "'")
                                        If datLst.Length = 1 Then
                                            Dim psDac As PropertySetData = psDat(DatIdx)
                                            If Not IsDBNull(datLst(0).Item(EntDef.Name)) Then
                                                Dim ValTxt As String = datLst(0).Item(EntDef.Name)
                                                Select Case EntDef.DataType
                                                    Case Autodesk.Aec.PropertyData.DataType.TrueFalse
                                                        psDac.SetData(ToBoolean(ValTxt))
                                                    Case Autodesk.Aec.PropertyData.DataType.Integer
                                                        psDac.SetData(ToInteger(ValTxt))
                                                    Case Autodesk.Aec.PropertyData.DataType.Real
                                                        psDac.SetData(ToDouble(ValTxt))
                                                    Case Autodesk.Aec.PropertyData.DataType.Text
                                                        psDac.SetData(ValTxt)
                                                End Select
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        Next
                    End If
                    boAns = True
            End Select
        End If
        Return boAns
    End Function
    ''' <summary>
    ''' Copies every store the source entity carries onto the target by reading each key as a
    ''' dictionary and writing it back. It returns True whenever it finishes without an exception.
    ''' </summary>
    Public Function CopyData(SrcOid As ObjectId, TarOid As ObjectId) As Boolean
        Dim boAns As Boolean = False
        Dim TblLst As List(Of String) = TableList(SrcOid)
        Dim DatDic As Dictionary(Of String, String)
        For Each DatKey As String In TblLst
            ' Before writing, the source and target entities are passed to TableCheck together.
            ' This widens a same-named property set definition's applies-to filter to cover the
            ' target's class, so SetDataDict can attach the set.
            TableCheck(DatKey, New List(Of ObjectId)(New ObjectId() {SrcOid, TarOid}))
            DatDic = GetDataDict(SrcOid, DatKey)
            SetDataDict(TarOid, DatKey, DatDic)
        Next
        boAns = True
        Return boAns
    End Function
#End Region

#Region "Field Operations"
    ''' <summary>
    ''' Adds one field to a store. ColTyp is matched against the texts "Double", "Integer" and
    ''' "String". For XD the field is added per entity in OidLst, and for OD and PS it is added to
    ''' the shared table definition.
    ''' </summary>
    Public Sub FieldAdd(DatKey As String, ColNam As String, ColTyp As String, ColDes As String, Optional OidLst As List(Of ObjectId) = Nothing)
        Dim DatKnd As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)
        Select Case DatKnd
            Case "XD" 'FieldAdd
                ' XD fields live only as entries on entities, so with no entity list there is
                ' nothing to change.
                If OidLst Is Nothing Then
                Else
                    For Each EntOid As ObjectId In OidLst
                        Dim Ent As Entity = EntOid.GetObject(OpenMode.ForWrite)
                        Dim XdaOld As Dictionary(Of String, String) = Ent.GetExtended("DSMW_XDATA")
                        ' The field is added with an empty value, and only entities that lack it
                        ' are rewritten.
                        If Not XdaOld.ContainsKey(ColNam) Then
                            XdaOld.Add(ColNam, "")
                            Ent.SetExtended(XdaOld, "DSMW_XDATA")
                        End If
                    Next
                End If
            Case "OD" 'FieldAdd
                Dim boFndCol As Boolean = False
                Dim APP As MapApplication = HostMapApplicationServices.Application
                Dim ODT As ObjectData.Table = APP.ActiveProject.ODTables.Item(TblNam)
                Using ODT
                    Dim FDsCol As FieldDefinitions = ODT.FieldDefinitions
                    ' GetColumnIndex returns -1 for an absent field. The new field is appended at
                    ' index Count, so existing field positions and records keep their order.
                    Dim FldNdx As Integer = FDsCol.GetColumnIndex(ColNam)
                    If FldNdx = -1 Then
                        Dim FldDef As ObjectData.FieldDefinition = Nothing
                        Select Case ColTyp
                            Case "Double"
                                FldDef = ObjectData.FieldDefinition.Create(ColNam, ColDes, Autodesk.Gis.Map.Constants.DataType.Real)
                            Case "Integer"
                                FldDef = ObjectData.FieldDefinition.Create(ColNam, ColDes, Autodesk.Gis.Map.Constants.DataType.Integer)
                            Case "String"
                                FldDef = ObjectData.FieldDefinition.Create(ColNam, ColDes, Autodesk.Gis.Map.Constants.DataType.Character)
                        End Select
                        FDsCol.AddColumn(FldDef, FDsCol.Count)
                    End If
                    ' The definition list is written back to the table even when the field already
                    ' existed.
                    APP.ActiveProject.ODTables.UpdateTable(TblNam, FDsCol)
                End Using 'ODT
            Case "PS" 'FieldAdd
                Dim DictPs As New DictionaryPropertySetDefinitions(ActDbs)
                Dim EntOid As ObjectId = DictPs.GetAt(TblNam)
                Dim EntPsd As PropertySetDefinition = EntOid.GetObject(OpenMode.ForRead)
                ' The definition was opened for read, so it is upgraded to write only when a new
                ' property really has to be added.
                If EntPsd.Definitions.IndexOf(ColNam) = -1 Then
                    EntPsd.UpgradeOpen()
                    Using EntDef As New PropertyDefinition
                        EntDef.SetToStandard(ActDbs)
                        EntDef.SubSetDatabaseDefaults(ActDbs)
                        EntDef.Name = ColNam
                        EntDef.Description = ColDes
                        Select Case ColTyp
                            Case "Double"
                                EntDef.DataType = Autodesk.Aec.PropertyData.DataType.Real
                            Case "Integer"
                                EntDef.DataType = Autodesk.Aec.PropertyData.DataType.Integer
                            Case "String"
                                EntDef.DataType = Autodesk.Aec.PropertyData.DataType.Text
                        End Select
                        ' New properties are made visible and writable, so GetDataTable captions
                        ' them "RW".
                        EntDef.IsVisible = True
                        EntDef.IsReadOnly = False
                        EntPsd.Definitions.Add(EntDef)
                    End Using
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Removes one field from a store. As in FieldAdd, XD works per entity and needs OidLst, while
    ''' OD and PS change the shared definition.
    ''' </summary>
    Public Sub FieldDelete(DatKey As String, ColNam As String, Optional OidLst As List(Of ObjectId) = Nothing)
        Dim DatKnd As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)
        Select Case DatKnd
            Case "XD" 'FieldDelete
                If OidLst Is Nothing Then
                Else
                    For Each EntOid As ObjectId In OidLst
                        Dim Ent As Entity = EntOid.GetObject(OpenMode.ForWrite)
                        Dim XdaOld As Dictionary(Of String, String) = Ent.GetExtended("DSMW_XDATA")
                        ' Only entities that actually carry the field are rewritten.
                        If XdaOld.ContainsKey(ColNam) Then
                            XdaOld.Remove(ColNam)
                            Ent.SetExtended(XdaOld, "DSMW_XDATA")
                        End If
                    Next
                End If
            Case "OD" 'FieldDelete
                Dim APP As MapApplication = HostMapApplicationServices.Application
                Dim ODT As ObjectData.Table = APP.ActiveProject.ODTables.Item(TblNam)
                Using ODT
                    Dim FDsCol As FieldDefinitions = ODT.FieldDefinitions
                    ' The field is removed by its index and the shortened definition list is
                    ' pushed back to the table with UpdateTable.
                    Dim FldNdx As Integer = FDsCol.GetColumnIndex(ColNam)
                    FDsCol.RemoveColumn(FldNdx)
                    APP.ActiveProject.ODTables.UpdateTable(TblNam, FDsCol)
                End Using 'ODT
            Case "PS" 'FieldDelete
                Dim DictPs As New DictionaryPropertySetDefinitions(ActDbs)
                Dim EntOid As ObjectId = DictPs.GetAt(TblNam)
                Dim EntPsd As PropertySetDefinition = EntOid.GetObject(OpenMode.ForRead)
                ' The definition is upgraded to write only when the property exists.
                If EntPsd.Definitions.IndexOf(ColNam) <> -1 Then
                    EntPsd.UpgradeOpen()
                    EntPsd.RemoveField(ColNam)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Returns empty column descriptors, each with a name and type but no data, for a key's fields.
    ''' They are read from the entities for XD and from the table definition for OD and PS.
    ''' </summary>
    Public Function FieldList(DatKey As String) As List(Of DataColumn)
        Dim ColLst As New List(Of DataColumn)
        Dim DatKnd As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)
        Select Case DatKnd
            Case "XD" 'FieldList
                Dim ColTxt As New List(Of String)
                Dim TypVal As New List(Of TypedValue)
                ' Here the key's table name is used as the registered application name in the
                ' selection filter. Keys from TableList carry XdaNam upper-cased in that position.
                TypVal.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, TblNam))
                Dim Filter As New SelectionFilter(TypVal.ToArray)
                Dim PrrSsg As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(TypVal.ToArray))
                ' SelectAll leaves Value as Nothing when no entity matches, and the result list is
                ' then empty.
                If Not PrrSsg.Value Is Nothing Then
                    Dim ObjIds() As ObjectId = PrrSsg.Value.GetObjectIds
                    For Each AdeOid As ObjectId In ObjIds
                        Dim Ent As Entity = AdeOid.GetObject(OpenMode.ForRead)
                        Dim ValArr As Array = Ent.GetXDataForApplication(TblNam).AsArray
                        If ValArr.Length > 0 Then
                            For Each RbfVal As Autodesk.AutoCAD.DatabaseServices.TypedValue In ValArr
                                If RbfVal.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                    Dim ValTxt As String = RbfVal.Value
                                    Dim IndDel As Integer = ValTxt.IndexOf("¦")
                                    ' Names are collected once each in first-seen order. The check
                                    ' is case-sensitive, so "Width" and "WIDTH" are both listed.
                                    If IndDel > 0 Then
                                        Dim ColNam As String = ValTxt.Substring(0, IndDel)
                                        If Not ColTxt.Contains(ColNam) Then
                                            ColLst.Add(New DataColumn(ColNam, GetType(String)))
                                            ColTxt.Add(ColNam)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            Case "OD" 'FieldList
                Dim APP As MapApplication = HostMapApplicationServices.Application
                Dim ODT As ObjectData.Table = APP.ActiveProject.ODTables.Item(TblNam)
                Using ODT
                    Dim ODsCol As FieldDefinitions = ODT.FieldDefinitions
                    For j As Integer = 0 To ODsCol.Count - 1
                        Dim FDat As FieldDefinition = ODsCol(j)
                        ' The type mapping matches the OD branch of GetDataTable, so these
                        ' descriptors line up with that table's columns.
                        Select Case FDat.Type
                            Case Autodesk.Gis.Map.Constants.DataType.Character
                                ColLst.Add(New DataColumn(FDat.Name, GetType(String)))
                            Case Autodesk.Gis.Map.Constants.DataType.Integer
                                ColLst.Add(New DataColumn(FDat.Name, GetType(Integer)))
                            Case Autodesk.Gis.Map.Constants.DataType.Point
                                ColLst.Add(New DataColumn(FDat.Name, GetType(String)))
                            Case Autodesk.Gis.Map.Constants.DataType.Real
                                ColLst.Add(New DataColumn(FDat.Name, GetType(Double)))
                            Case Autodesk.Gis.Map.Constants.DataType.UnknownType
                                ColLst.Add(New DataColumn(FDat.Name, GetType(String)))
                        End Select
                    Next
                End Using 'ODT
            Case "PS" 'FieldList
                Dim DicPs As New DictionaryPropertySetDefinitions(ActDbs)
                Dim PsdOid As ObjectId = DicPs.GetAt(TblNam)
                Dim PsdDef As PropertySetDefinition = PsdOid.GetObject(OpenMode.ForRead)
                For Each DefNdx As PropertyDefinition In PsdDef.Definitions
                    ' This mapping differs from the PS branch of GetDataTable: only TrueFalse,
                    ' Integer and Text get specific types, and everything else, Real included, is
                    ' described as String.
                    Select Case DefNdx.DataType
                        Case Autodesk.Aec.PropertyData.DataType.TrueFalse
                            ColLst.Add(New DataColumn(DefNdx.Name, GetType(Boolean)))
                        Case Autodesk.Aec.PropertyData.DataType.Integer
                            ColLst.Add(New DataColumn(DefNdx.Name, GetType(Integer)))
                        Case Autodesk.Aec.PropertyData.DataType.Text
                            ColLst.Add(New DataColumn(DefNdx.Name, GetType(String)))
                        Case Else
                            ColLst.Add(New DataColumn(DefNdx.Name, GetType(String)))
                    End Select
                Next
        End Select
        Return ColLst
    End Function
    ''' <summary>
    ''' Renames one field. XD renames the entry on each entity in OidLst. OD and PS rename the field
    ''' in the shared definition, and the stored values are not touched by this method.
    ''' </summary>
    Public Sub FieldRename(DatKey As String, OldNam As String, NewNam As String, Optional OidLst As List(Of ObjectId) = Nothing)
        Dim DatKnd As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)
        Select Case DatKnd
            Case "XD" 'FieldRename
                If OidLst Is Nothing Then
                Else
                    For Each EntOid As ObjectId In OidLst
                        Dim Ent As Entity = EntOid.GetObject(OpenMode.ForWrite)
                        Dim XdaOld As Dictionary(Of String, String) = Ent.GetExtended("DSMW_XDATA")
                        ' Entities that do not carry the old name are skipped and not rewritten.
                        If XdaOld.ContainsKey(OldNam) Then
                            XdaOld.Rename(OldNam, NewNam)
                            Ent.SetExtended(XdaOld, "DSMW_XDATA")
                        End If
                    Next
                End If
            Case "OD" 'FieldRename
                Dim APP As MapApplication = HostMapApplicationServices.Application
                Dim ODT As ObjectData.Table = APP.ActiveProject.ODTables.Item(TblNam)
                Using ODT
                    Dim FDsCol As FieldDefinitions = ODT.FieldDefinitions
                    ' The definition is renamed in place at its own index, so field order, and
                    ' with it the positional pairing used elsewhere, stays the same.
                    Dim FldNdx As Integer = FDsCol.GetColumnIndex(OldNam)
                    Dim FldDef As FieldDefinition = FDsCol(FldNdx)
                    FldDef.Name = NewNam
                    FDsCol.SetColumn(FldDef, FldNdx)
                    APP.ActiveProject.ODTables.UpdateTable(TblNam, FDsCol)
                End Using 'ODT
            Case "PS" 'FieldRename
                Dim DictPs As New DictionaryPropertySetDefinitions(ActDbs)
                Dim EntOid As ObjectId = DictPs.GetAt(TblNam)
                Dim EntPsd As PropertySetDefinition = EntOid.GetObject(OpenMode.ForRead)
                ' IndexOf returns -1 when the property is absent, in which case nothing changes.
                ' Otherwise the owning definition is upgraded before the property's name is set.
                Dim FldNdx As Integer = EntPsd.Definitions.IndexOf(OldNam)
                If FldNdx >= 0 Then
                    Dim EntPdf As PropertyDefinition = EntPsd.Definitions(FldNdx)
                    EntPsd.UpgradeOpen()
                    EntPdf.Name = NewNam
                End If
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Flattens one entity's data for a key into a name-to-text dictionary, which SetDataDict and
    ''' CopyData consume.
    ''' </summary>
    Public Function GetDataDict(EntOid As ObjectId, DatKey As String) As Dictionary(Of String, String)
        ' The dictionary matches names case-insensitively for the OD and PS branches. The XD
        ' branch replaces it with whatever GetExtended returns.
        Dim DatDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim DatEnt As Entity = EntOid.GetObject(OpenMode.ForRead)
        Dim DatKnd As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)
        Select Case DatKnd
            Case "XD" 'GetDataDict
                DatDic = DatEnt.GetExtended("DSMW_XDATA")
            Case "OD" 'GetDataDict
                Dim APP As MapApplication = HostMapApplicationServices.Application
                Dim ODT As ObjectData.Table = APP.ActiveProject.ODTables.Item(TblNam)
                Using ODT
                    Dim ODRecs As ObjectData.Records = ODT.GetObjectTableRecords(0, EntOid, Autodesk.Gis.Map.Constants.OpenMode.OpenForRead, True)
                    Using ODRecs
                        ' The method expects at most one record per entity. A second record
                        ' repeats the field names, and Dictionary.Add rejects a repeated key with
                        ' an exception.
                        If ODRecs.Count > 0 Then
                            Dim ODDef As ObjectData.FieldDefinitions = ODT.FieldDefinitions
                            For Each ODRec As Record In ODRecs
                                For Fc As Integer = 0 To ODRec.Count - 1
                                    Dim ValTxt As String = ""
                                    Dim ODVal As Utilities.MapValue = ODRec(Fc)
                                    Dim FldDef As ObjectData.FieldDefinition = ODDef(Fc)
                                    Select Case ODVal.Type
                                        Case Autodesk.Gis.Map.Constants.DataType.Character
                                            ValTxt = ODVal.StrValue
                                        Case Autodesk.Gis.Map.Constants.DataType.Integer
                                            ValTxt = ODVal.Int32Value.ToString
                                        ' Point values are turned into text through
                                        ' SupExtPoint3d.ToStringXYZ, while the other types use
                                        ' ToString.
                                        Case Autodesk.Gis.Map.Constants.DataType.Point
                                            ValTxt = SupExtPoint3d.ToStringXYZ(ODVal.Point, "")
                                        Case Autodesk.Gis.Map.Constants.DataType.Real
                                            ValTxt = ODVal.DoubleValue.ToString
                                    End Select
                                    DatDic.Add(FldDef.Name, ValTxt)
                                Next
                            Next
                        End If
                    End Using 'ODRecs
                End Using 'ODT
            Case "PS" 'GetDataDict
                ' All property sets on the entity are read, not only the one named in the key. A
                ' property name shared by two sets makes Add throw.
                For Each PrpOid As ObjectId In PropertyDataServices.GetPropertySets(DatEnt)
                    Dim psInst As PropertySet = PrpOid.GetObject(OpenMode.ForRead)
                    Dim PrdOid As ObjectId = psInst.PropertySetDefinition
                    Dim psDef As PropertySetDefinition = PrdOid.GetObject(OpenMode.ForRead)
                    Dim PrpDac As PropertySetDataCollection = psInst.PropertySetData
                    ' Data entries and definitions are paired by index, the same ordering
                    ' assumption that SetDataTable and SetDataDict make.
                    For Fc As Integer = 0 To PrpDac.Count - 1
                        Dim EntDef = psDef.Definitions(Fc)
                        Dim EntDac = PrpDac.Item(Fc)
                        Dim ValTxt As String = EntDac.GetData.ToString
                        DatDic.Add(EntDef.Name, ValTxt)
                    Next
                Next
        End Select
        Return DatDic
    End Function
    ''' <summary>
    ''' Builds a DataSet holding one table per OD table and one per property set definition in use.
    ''' XD data is not included.
    ''' </summary>
    Public Function GetDataSet(Optional OidLst As List(Of ObjectId) = Nothing) As DataSet
        ' The DataSet name is the drawing name with ".dwg" removed, so "Site.dwg" gives "Site".
        ' Replace is case-sensitive, so ".DWG" would stay.
        Dim DatDat As New DataSet(DwgName(ActEdt).Replace(".dwg", ""))
        Dim XDatTbl As DataTable = Nothing
        ' With no list, every table gets its columns, including Handle, but no rows.
        If OidLst Is Nothing Then OidLst = New List(Of ObjectId)
        Dim APP As MapApplication = HostMapApplicationServices.Application
        Dim TblLst As Specialized.StringCollection = APP.ActiveProject.ODTables.GetTableNames
        For Each TblNam As String In TblLst
            ' OD keys are upper-cased here, while PS keys use the definition name as stored.
            XDatTbl = GetDataTable("OD¦" & TblNam.ToUpper, OidLst)
            DatDat.Tables.Add(XDatTbl)
        Next
        Dim DicDsd As New DictionaryPropertySetDefinitions(ActDbs)
        Dim PsdLst As Specialized.StringCollection = DicDsd.NamesInUse
        For Each PsdNam As String In PsdLst
            XDatTbl = GetDataTable("PS¦" & PsdNam, OidLst)
            DatDat.Tables.Add(XDatTbl)
        Next
        Return DatDat
    End Function
    ''' <summary>
    ''' Maps every key known in the drawing to a description, with upper-cased key names. The XD key
    ''' appears only when the application is registered and has an empty description, and OD tables
    ''' use their own name as the description.
    ''' </summary>
    Public Function GetDescriptions() As Dictionary(Of String, String)
        Dim DesDic As New Dictionary(Of String, String)
        Dim RegApp As RegAppTable = ActDbs.RegAppTableId.GetObject(OpenMode.ForRead)
        If RegApp.Has(XdaNam) Then
            DesDic.Add("XD¦" & XdaNam.ToUpper, "")
        End If
        Dim APP As MapApplication = HostMapApplicationServices.Application
        Dim TblLst As Specialized.StringCollection = APP.ActiveProject.ODTables.GetTableNames
        For Each TblNam As String In TblLst
            Dim ODT As ObjectData.Table = APP.ActiveProject.ODTables.Item(TblNam)
            Using ODT
                DesDic.Add("OD¦" & ODT.Name.ToUpper, ODT.Name)
            End Using 'ODT
        Next
        Dim DicDsd As New DictionaryPropertySetDefinitions(ActDbs)
        Dim PsdLst As Specialized.StringCollection = DicDsd.NamesInUse
        For Each PsdNam As String In PsdLst
            Dim EntOid As ObjectId = DicDsd.GetAt(PsdNam)
            Dim EntPsd As PropertySetDefinition = EntOid.GetObject(OpenMode.ForRead)
            DesDic.Add("PS¦" & CType(EntPsd, Autodesk.Aec.DatabaseServices.DictionaryRecord).Name.ToUpper, EntPsd.Description)
        Next
        Return DesDic
    End Function
    ''' <summary>
    ''' Lists the entities that carry data for a key.
    ''' </summary>
    Public Function GetObjectIds(DatKey As String) As List(Of ObjectId)
        Dim OidLst As New List(Of ObjectId)
        Dim DatKnd As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)
        Select Case DatKnd
            Case "XD" 'GetObjectIds
                Dim TypVal As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
                TypVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ExtendedDataRegAppName, TblNam))
                Dim Filter As New SelectionFilter(TypVal.ToArray)
                ' For XD, a drawing-wide SelectAll filters on the registered application name.
                ' Value is Nothing when nothing matches.
                Dim PrrSsg As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(TypVal.ToArray))
                If Not PrrSsg.Value Is Nothing Then OidLst.AddRange(PrrSsg.Value.GetObjectIds)
            Case "OD" 'GetObjectIds
                ' OD and PS scan only model space, so entities in other layouts or block
                ' definitions are not returned.
                Dim BTR As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                Dim APP As MapApplication = HostMapApplicationServices.Application
                Dim ODT As ObjectData.Table = APP.ActiveProject.ODTables.Item(TblNam)
                Using ODT
                    For Each Oid As ObjectId In BTR
                        Dim ODRecs As ObjectData.Records = ODT.GetObjectTableRecords(0, Oid, Autodesk.Gis.Map.Constants.OpenMode.OpenForRead, True)
                        Using ODRecs
                            If ODRecs.Count > 0 Then
                                OidLst.Add(Oid)
                            End If
                        End Using 'ODRecs
                    Next
                End Using 'ODT
            Case "PS" 'GetObjectIds
                Dim BTR As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                ' Any attached property set qualifies. The key's table name is not checked in the
                ' PS branch.
                For Each Oid As ObjectId In BTR
                    Dim Ent As Entity = Oid.GetObject(OpenMode.ForRead)
                    Dim PrpLst As ObjectIdCollection
                    PrpLst = PropertyDataServices.GetPropertySets(Ent)
                    If PrpLst.Count > 0 Then OidLst.Add(Oid)
                Next
        End Select
        Return OidLst
    End Function
    ''' <summary>
    ''' Gives an entity empty data for a key. It returns True only when the XD branch writes new
    ''' xdata.
    ''' </summary>
    Public Function Initialize(EntOid As ObjectId, DatKey As String) As Boolean
        Dim boAns As Boolean = False
        Dim Ent As Entity = EntOid.GetObject(OpenMode.ForWrite)
        Dim DatKnd As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)
        Select Case DatKnd
            Case "XD" 'Initialize
                ' Xdata is written only to entities that have none for the application. The name
                ' is registered first because xdata can only reference a registered application.
                Dim XdaTyp As Object = Ent.GetXDataForApplication(XdaNam)
                If XdaTyp Is Nothing Then
                    RegAppAdd(ActDbs, XdaNam)
                    ' Field names come from FieldList, that is from entities already carrying
                    ' xdata. Each name is written as "Name¦" with an empty value, so "Width" gives
                    ' "Width¦", which GetDataTable reads as column WIDTH with an empty value.
                    Dim ColLst As List(Of DataColumn) = FieldList(DatKey)
                    Dim ColNam As List(Of String) = Names(ColLst)
                    Dim ColVal As ResultBuffer = New ResultBuffer
                    Try
                        ' The first value of an xdata buffer must be the application name. The
                        ' field entries follow it.
                        ColVal.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, XdaNam))
                        For Each Nam As String In ColNam
                            Dim FldTxt As String = Nam & "¦"
                            ColVal.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, FldTxt))
                        Next
                        If Not Ent.IsWriteEnabled Then Ent.UpgradeOpen()
                        Ent.XData = ColVal
                        boAns = True
                    Finally
                        ' The buffer is disposed in Finally so it is released even if assigning
                        ' XData throws.
                        If Not ColVal Is Nothing Then ColVal.Dispose()
                    End Try
                End If
            Case "OD" 'Initialize
                Dim APP As MapApplication = HostMapApplicationServices.Application
                Dim ODT As ObjectData.Table = APP.ActiveProject.ODTables.Item(TblNam)
                Using ODT
                    Dim ODRecs As ObjectData.Records = ODT.GetObjectTableRecords(0, EntOid, Autodesk.Gis.Map.Constants.OpenMode.OpenForWrite, True)
                    Using ODRecs
                        If ODRecs.Count = 0 Then
                            Dim ODRec As ObjectData.Record = ObjectData.Record.Create
                            Using ODRec
                                ODT.InitRecord(ODRec)    ' init a record instance
                            End Using ' This disposes the record instance
                        End If
                    End Using 'ODRecs
                End Using 'ODT
            Case "PS" 'Initialize
                ' The set is attached only when the definition exists and the entity carries no
                ' property set at all. An entity that already has some other set is not given this
                ' one.
                Dim DictPs As New DictionaryPropertySetDefinitions(ActDbs)
                If DictPs.Has(TblNam, ActTrn) Then
                    Dim PsdOid As ObjectId = DictPs.GetAt(TblNam)
                    Dim PrpOid As ObjectIdCollection = PropertyDataServices.GetPropertySets(Ent)
                    If PrpOid.Count = 0 Then
                        PropertyDataServices.AddPropertySet(Ent, PsdOid)
                    End If
                End If
        End Select
        Return boAns
    End Function
    ''' <summary>
    ''' Makes sure a property set definition with this name exists and returns its key. Unlike
    ''' DataTableKey, the name is not upper-cased.
    ''' </summary>
    Public Function SetDataInit(TblNam As String, Optional ObjLst As List(Of String) = Nothing) As String
        Dim DatKey As String = ""
        DatKey = "PS¦" & TblNam
        Dim EdtDat As Database = ActDbs()
        Dim DictPs As New DictionaryPropertySetDefinitions(EdtDat)
        If Not DictPs.Has(TblNam, ActTrn) Then
            Dim EntPsd As New PropertySetDefinition
            EntPsd.SetToStandard(EdtDat)
            EntPsd.SubSetDatabaseDefaults(EdtDat)
            EntPsd.Description = "C3DTools Created DataTable"
            Dim EntNam As New StringCollection
            ' Without ObjLst the applies-to filter receives an empty class list.
            If Not ObjLst Is Nothing Then
                For Each ObjNam As String In ObjLst
                    EntNam.Add(ObjNam)
                Next
            End If
            EntPsd.SetAppliesToFilter(EntNam, False)
            ' The definition is added to the dictionary first and only then handed to the
            ' transaction, the same order as in SetDataTable.
            DictPs.AddNewRecord(TblNam, EntPsd)
            ActTrn.AddNewlyCreatedDBObject(EntPsd, True)
        End If
        Return DatKey
    End Function
    ''' <summary>
    ''' Writes a name-to-text dictionary onto one entity. The result is True for OD, and for PS when
    ''' the definition exists. The XD branch leaves it False.
    ''' </summary>
    Public Function SetDataDict(EntOid As ObjectId, DatKey As String, DatDic As Dictionary(Of String, String)) As Boolean
        Dim boAns As Boolean = False
        Dim DatKnd As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)
        Dim DatEnt As Entity = EntOid.GetObject(OpenMode.ForWrite)
        Select Case DatKnd
            Case "XD" 'SetDataDict
                Dim XdaTmp As Dictionary(Of String, String) = DatEnt.GetExtended("DSMW_XDATA")
                ' Merges like SetDataTable: keys not in DatDic stay, new keys are added, and
                ' shared keys take the new value.
                For Each DatKvp In DatDic
                    If Not XdaTmp.ContainsKey(DatKvp.Key) Then
                        XdaTmp.Add(DatKvp.Key, DatKvp.Value)
                    Else
                        XdaTmp.Item(DatKvp.Key) = DatDic.Item(DatKvp.Key)
                    End If
                Next
                DatEnt.SetExtended(XdaTmp, "DSMW_XDATA")
            Case "OD" 'SetDataDict
                Dim APP As MapApplication = HostMapApplicationServices.Application
                Dim ODT As ObjectData.Table = APP.ActiveProject.ODTables.Item(TblNam)
                Using ODT
                    Dim ODRecs As ObjectData.Records = ODT.GetObjectTableRecords(0, EntOid, Autodesk.Gis.Map.Constants.OpenMode.OpenForWrite, True)
                    Using ODRecs
                        ' Every existing record is removed before a fresh one is added, so
                        ' afterwards the entity holds exactly one record for this table.
                        If ODRecs.Count > 0 Then
                            Dim RecEnm As IEnumerator = ODRecs.GetEnumerator
                            While RecEnm.MoveNext
                                ODRecs.RemoveRecord()
                            End While
                        End If
                        Dim ODRec As ObjectData.Record = ObjectData.Record.Create
                        ODT.InitRecord(ODRec)
                        Dim FDs As FieldDefinitions = ODT.FieldDefinitions
                        For Fc As Integer = 0 To ODRec.Count - 1
                            Dim MapVal As Utilities.MapValue = ODRec(Fc)
                            Dim FldDef As ObjectData.FieldDefinition = FDs(Fc)
                            Using FldDef
                                ' Fields missing from the dictionary, or mapped to Nothing, keep
                                ' the value InitRecord gave them. Name matching follows the
                                ' dictionary's comparer, which is case-insensitive for
                                ' dictionaries made by GetDataDict's OD and PS branches.
                                If Not FldDef.Name Is Nothing Then
                                    If DatDic.ContainsKey(FldDef.Name) Then
                                        Dim ValTxt As String = DatDic.Item(FldDef.Name)
                                        If Not ValTxt Is Nothing Then
                                            Select Case MapVal.Type
                                                Case Autodesk.Gis.Map.Constants.DataType.Character
                                                    MapVal.Assign(ValTxt)
                                                Case Autodesk.Gis.Map.Constants.DataType.Integer
                                                    MapVal.Assign(ToInteger(ValTxt))
                                                Case Autodesk.Gis.Map.Constants.DataType.Point
                                                    Dim ODPnt As New Point3d
                                                    SupExtPoint3d.SetByString(ODPnt, ValTxt)
                                                    MapVal.Assign(ODPnt)
                                                Case Autodesk.Gis.Map.Constants.DataType.Real
                                                    MapVal.Assign(ToDouble(ValTxt))
                                            End Select
                                        End If
                                    End If
                                End If
                            End Using 'FldDef
                        Next
                        ODT.AddRecord(ODRec, EntOid)
                    End Using 'ODRecs
                End Using 'ODT
                boAns = True
            Case "PS" 'SetDataDict
                Dim DictPs As New DictionaryPropertySetDefinitions(ActDbs)
                ' Nothing is written unless the definition exists. An entity with no sets gets one
                ' attached and the collection is read again so the new set is included.
                If DictPs.Has(TblNam, ActTrn) Then
                    Dim PsdOid As ObjectId = DictPs.GetAt(TblNam)
                    Dim PrpOid As ObjectIdCollection = PropertyDataServices.GetPropertySets(DatEnt)
                    If PrpOid.Count = 0 Then
                        PropertyDataServices.AddPropertySet(DatEnt, PsdOid)
                        PrpOid = PropertyDataServices.GetPropertySets(DatEnt)
                    End If
                    For Each PrpId As ObjectId In PrpOid
                        Dim psInst As PropertySet = PrpId.GetObject(OpenMode.ForWrite)
                        Dim PrdOid As ObjectId = psInst.PropertySetDefinition
                        Dim psDef As PropertySetDefinition = PrdOid.GetObject(OpenMode.ForWrite)
                        ' Unlike SetDataTable, this comparison ignores case, so "walls" matches a
                        ' definition named "WALLS".
                        If CType(psDef, Autodesk.Aec.DatabaseServices.DictionaryRecord).Name.ToUpper = TblNam.ToUpper Then
                            Dim PrpDac As PropertySetDataCollection = psInst.PropertySetData
                            ' Properties are paired with data entries by index, and only
                            ' properties named in the dictionary are written. Each value is
                            ' converted to the property's type first.
                            For Fc As Integer = 0 To PrpDac.Count - 1
                                Dim PrpDef As PropertyDefinition = psDef.Definitions(Fc)
                                If DatDic.ContainsKey(PrpDef.Name) Then
                                    Dim PrpDat As PropertySetData = PrpDac(Fc)
                                    Dim ValTxt As String = DatDic.Item(PrpDef.Name)
                                    Select Case PrpDef.DataType
                                        Case Autodesk.Aec.PropertyData.DataType.TrueFalse
                                            PrpDat.SetData(ToBoolean(ValTxt))
                                        Case Autodesk.Aec.PropertyData.DataType.Integer
                                            PrpDat.SetData(ToInteger(ValTxt))
                                        Case Autodesk.Aec.PropertyData.DataType.Real
                                            PrpDat.SetData(ToDouble(ValTxt))
                                        Case Autodesk.Aec.PropertyData.DataType.Text
                                            PrpDat.SetData(ValTxt)
                                    End Select
                                End If
                            Next
                        End If
                    Next
                    boAns = True
                End If
        End Select
        Return boAns
    End Function
    ''' <summary>
    ''' Widens the applies-to filter of the property set definition named by the key so it covers
    ''' the class of every listed entity. The kind prefix is not consulted, so any key whose name
    ''' matches a definition has an effect.
    ''' </summary>
    Public Sub TableCheck(DatKey As String, OidLst As List(Of ObjectId))
        Dim DatNam As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)
        Dim EdtDat As Database = ActDbs()
        Dim DicDsd As New DictionaryPropertySetDefinitions(EdtDat)
        If DicDsd.Has(TblNam, ActTrn) Then
            Dim EntOid As ObjectId = DicDsd.GetAt(TblNam)
            Dim EntPsd As PropertySetDefinition = EntOid.GetObject(OpenMode.ForWrite)
            ' Class names are appended, not replaced. A filter of {"AcDbLine"} plus a polyline
            ' becomes {"AcDbLine", "AcDbPolyline"}.
            Dim NamCol As StringCollection = EntPsd.AppliesToFilter
            For Each Oid As ObjectId In OidLst
                If Not NamCol.Contains(Oid.ObjectClass.Name) Then
                    NamCol.Add(Oid.ObjectClass.Name)
                End If
            Next
            EntPsd.SetAppliesToFilter(NamCol, False)
        End If
    End Sub
    ''' <summary>
    ''' Lists keys with upper-cased names. An invalid id such as ObjectId.Null asks for every key in
    ''' the drawing, while a valid id asks only for the keys that entity carries.
    ''' </summary>
    Public Function TableList(EntOid As ObjectId) As List(Of String)
        Dim DatLst As New List(Of String)
        Dim RegApp As RegAppTable = ActDbs.RegAppTableId.GetObject(OpenMode.ForRead)
        If RegApp.Has(XdaNam) Then
            ' Drawing-wide, the XD key is listed only if some entity still carries xdata for the
            ' application, not merely because the name is registered.
            If Not EntOid.IsValid Then
                Dim FltLst As New List(Of TypedValue)
                FltLst.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, XdaNam))
                Dim FltOid As New SelectionFilter(FltLst.ToArray)
                Dim PrrSel As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(FltLst.ToArray))
                If Not PrrSel.Value Is Nothing Then DatLst.Add("XD¦" & XdaNam.ToUpper)
            Else
                Dim Ent As Entity = EntOid.GetObject(OpenMode.ForRead)
                Dim XdaTyp As Object = Ent.GetXDataForApplication(XdaNam)
                If Not XdaTyp Is Nothing Then DatLst.Add("XD¦" & XdaNam.ToUpper)
            End If
        End If
        Dim APP As MapApplication = HostMapApplicationServices.Application
        Dim TblLst As Specialized.StringCollection = APP.ActiveProject.ODTables.GetTableNames
        ' Drawing-wide, every OD table is listed, even one with no records.
        If Not EntOid.IsValid Then
            For Each TblNam As String In TblLst
                DatLst.Add("OD¦" & TblNam.ToUpper)
            Next
        Else
            For Each TblNam As String In TblLst
                Dim ODT As ObjectData.Table = APP.ActiveProject.ODTables.Item(TblNam)
                Using ODT
                    Dim ODRecs As ObjectData.Records = ODT.GetObjectTableRecords(0, EntOid, Autodesk.Gis.Map.Constants.OpenMode.OpenForRead, True)
                    Using ODRecs
                        If ODRecs.Count > 0 Then
                            DatLst.Add("OD¦" & TblNam.ToUpper)
                        End If
                    End Using 'ODRecs
                End Using 'ODT
            Next
        End If
        If Not EntOid.IsValid Then
            Dim DicDsd As New DictionaryPropertySetDefinitions(ActDbs)
            Dim PsdLst As Specialized.StringCollection = DicDsd.NamesInUse
            For Each PsdNam As String In PsdLst
                DatLst.Add("PS¦" & PsdNam.ToUpper)
            Next
        Else
            Dim Ent As Entity = EntOid.GetObject(OpenMode.ForRead)
            ' For one entity, one PS key is added per attached property set, named after the set's
            ' definition.
            For Each psId As ObjectId In PropertyDataServices.GetPropertySets(Ent)
                Dim DefDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                Dim psInst As PropertySet = psId.GetObject(OpenMode.ForRead)
                Dim prdId As ObjectId = psInst.PropertySetDefinition
                Dim psDef As PropertySetDefinition = prdId.GetObject(OpenMode.ForRead)
                Dim psDac As PropertySetDataCollection = psInst.PropertySetData
                For Fc As Integer = 0 To psDac.Count - 1
                    Dim psDef1 As PropertyDefinition = psDef.Definitions(Fc)
                    Dim psDac1 As PropertySetData = psDac(Fc)
                    Dim ValTxt As String = psDac1.GetData.ToString
                    DefDic.Add(psDef1.Name, ValTxt)
                Next
                DatLst.Add("PS¦" & CType(psDef, Autodesk.Aec.DatabaseServices.DictionaryRecord).Name.ToUpper)
            Next
        End If
        Return DatLst
    End Function
    ''' <summary>
    ''' Removes data for a key. A valid entity id strips that entity's data, and an invalid id
    ''' removes the whole table from the drawing.
    ''' </summary>
    Public Function TableRemove(DatKey As String, EntOid As ObjectId) As Boolean
        Dim boAns As Boolean = False
        Dim DatKnd As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)
        Select Case DatKnd
            Case "XD" 'TableRemove
                If EntOid.IsValid Then
                    Dim Ent As Entity = EntOid.GetObject(OpenMode.ForWrite)
                    ' Assigning a buffer that holds only the application name removes that
                    ' application's xdata from the entity and leaves other applications' xdata in
                    ' place.
                    Ent.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, XdaNam))
                    boAns = True
                Else
                    Dim RegApp As RegAppTable = ActDbs.RegAppTableId.GetObject(OpenMode.ForRead)
                    If RegApp.Has(XdaNam) Then
                        Dim FltLst As New List(Of TypedValue)
                        FltLst.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, XdaNam))
                        Dim FltOid As New SelectionFilter(FltLst.ToArray)
                        Dim PrrSel As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(FltLst.ToArray))
                        If Not PrrSel.Value Is Nothing Then
                            ' One buffer is reused for every entity and disposed by Using after
                            ' the loop.
                            Using RsbRem As New ResultBuffer
                                RsbRem.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, XdaNam))
                                For Each ObjOid As ObjectId In PrrSel.Value.GetObjectIds
                                    Dim OdeEnt As Entity = ObjOid.GetObject(OpenMode.ForWrite)
                                    OdeEnt.XData = RsbRem
                                Next
                            End Using
                        End If
                        ' Database.Purge removes from the collection any id that is still
                        ' referenced. The registered application record is erased only if it
                        ' survives that check.
                        Dim ObjLst As ObjectIdCollection = New ObjectIdCollection()
                        Dim Ador As RegAppTableRecord = RegApp(XdaNam).GetObject(OpenMode.ForWrite)
                        ObjLst.Add(Ador.ObjectId)
                        ActDbs.Purge(ObjLst)
                        If ObjLst.Count > 0 Then
                            For Each objId As ObjectId In ObjLst
                                Dim ObjDba As DBObject = objId.GetObject(OpenMode.ForWrite)
                                ObjDba.Erase()
                            Next objId
                        End If
                        boAns = True
                    End If
                End If
            Case "OD" 'TableRemove
                If EntOid.IsValid Then
                    Dim OdeEnt As Entity = EntOid.GetObject(OpenMode.ForWrite)
                    Dim APP As MapApplication = HostMapApplicationServices.Application
                    Dim ODT As ObjectData.Table = APP.ActiveProject.ODTables.Item(TblNam)
                    Using ODT
                        Dim ODRecs As ObjectData.Records = ODT.GetObjectTableRecords(0, EntOid, Autodesk.Gis.Map.Constants.OpenMode.OpenForWrite, True)
                        Using ODRecs
                            ' Every record the entity holds in this table is removed, and True is
                            ' returned only if there was at least one.
                            If ODRecs.Count > 0 Then
                                Dim RecEnm As IEnumerator = ODRecs.GetEnumerator
                                While RecEnm.MoveNext
                                    ODRecs.RemoveRecord()
                                End While
                                boAns = True
                            End If
                        End Using 'ODRecs
                    End Using 'ODT
                Else
                    Dim APP As MapApplication = HostMapApplicationServices.Application
                    ' The whole OD table is removed only if it is defined, and only then is True
                    ' returned.
                    If APP.ActiveProject.ODTables.IsTableDefined(TblNam) Then
                        APP.ActiveProject.ODTables.RemoveTable(TblNam)
                        boAns = True
                    End If
                End If
            Case "PS" 'TableRemove
                If EntOid.IsValid Then
                    Dim Ent As Entity = EntOid.GetObject(OpenMode.ForWrite)
                    ' Every property set on the entity is erased, whatever its definition, and the
                    ' branch returns False.
                    For Each psId As ObjectId In PropertyDataServices.GetPropertySets(Ent)
                        Dim psInst As PropertySet = psId.GetObject(OpenMode.ForWrite)
                        psInst.Erase()
                    Next
                    boAns = False
                Else
                    Dim DictPs As New DictionaryPropertySetDefinitions(ActDbs)
                    ' Drawing-wide removal erases the definition itself, and True is returned only
                    ' when it existed.
                    If DictPs.Has(TblNam, ActTrn) Then
                        Dim PsdOid As ObjectId = DictPs.GetAt(TblNam)
                        Dim EntPsd As PropertySetDefinition = PsdOid.GetObject(OpenMode.ForWrite)
                        EntPsd.Erase()
                        boAns = True
                    End If
                End If
        End Select
        Return boAns
    End Function
    ''' <summary>
    ''' Renames a table. Both keys must have the same kind. XD always returns False because its data
    ''' sits under one fixed application name. OD and PS rename only when the old name exists and
    ''' the new one is free.
    ''' </summary>
    Public Function TableRename(OldKey As String, NewKey As String) As Boolean
        Dim boAns As Boolean = False
        Dim KndOld As String = OldKey.Substring(0, 2)
        Dim TblOld As String = OldKey.Substring(3)
        Dim KndNew As String = NewKey.Substring(0, 2)
        Dim TblNew As String = NewKey.Substring(3)
        If KndOld.Equals(KndNew) Then
            Select Case KndOld
                Case "XD" 'TableRename
                    boAns = False
                Case "OD" 'TableRename
                    Dim APP As MapApplication = HostMapApplicationServices.Application
                    Dim TblDef As Autodesk.Gis.Map.ObjectData.Tables = APP.ActiveProject.ODTables
                    If TblDef.IsTableDefined(TblOld) Then
                        If Not TblDef.IsTableDefined(TblNew) Then
                            APP.ActiveProject.ODTables.RenameTable(TblOld, TblNew)
                            boAns = True
                        End If
                    End If
                Case "PS" 'TableRename
                    Dim DicDsd As New DictionaryPropertySetDefinitions(ActDbs)
                    If DicDsd.Has(TblOld, ActTrn) Then
                        If Not DicDsd.Has(TblNew, ActTrn) Then
                            Dim DirOid As ObjectId = DicDsd.GetAt(TblOld)
                            ' The definition is opened for write before the dictionary renames its
                            ' entry.
                            Dim DirDsd As PropertySetDefinition = DirOid.GetObject(OpenMode.ForWrite)
                            DicDsd.Rename(TblOld, TblNew, ActTrn)
                            boAns = True
                        End If
                    End If
            End Select
        End If
        Return boAns
    End Function

    ''' <summary>
    ''' Flattens every property set on one entity into a name-to-text dictionary. If two sets share
    ''' a property name, the first one met wins, and names are compared case-sensitively, unlike
    ''' GetDataDict.
    ''' </summary>
    Public Function PropEntityData(PrcOid As ObjectId) As Dictionary(Of String, String)
        Dim TmpDic As New Dictionary(Of String, String)
        Dim PrpLoc As Entity = PrcOid.GetObject(OpenMode.ForRead)
        Dim PrpCol As ObjectIdCollection = PropertyDataServices.GetPropertySets(PrpLoc)
        For Each PrpOid As ObjectId In PrpCol
            Dim psInst As PropertySet = PrpOid.GetObject(OpenMode.ForRead)
            Dim PrdOid As ObjectId = psInst.PropertySetDefinition
            Dim psDef As PropertySetDefinition = PrdOid.GetObject(OpenMode.ForRead)
            For Each DefNdx As PropertyDefinition In psDef.Definitions
                If Not TmpDic.ContainsKey(DefNdx.Name) Then
                    Dim PrpIdx As Integer = psInst.PropertyNameToId(DefNdx.Name)
                    Dim PrpVal As String = psInst.GetAt(PrpIdx).ToString
                    TmpDic.Add(DefNdx.Name, PrpVal)
                End If
            Next
        Next
        Return TmpDic
    End Function
    ''' <summary>
    ''' Collects PS keys for every definition found on any of the entities, passing each through
    ''' GenStrings.CheckAdd. The list is then sorted with the default string comparer.
    ''' </summary>
    Public Function PropDataTables(OidLst As List(Of ObjectId)) As List(Of String)
        Dim TblLst As New List(Of String)
        For Each objId As ObjectId In OidLst
            Dim Entity As Entity = objId.GetObject(OpenMode.ForRead)
            Dim PsIdCol As ObjectIdCollection = PropertyDataServices.GetPropertySets(Entity)
            For Each PsId As ObjectId In PsIdCol
                Dim psInst As PropertySet = PsId.GetObject(OpenMode.ForRead)
                Dim psDid As ObjectId = psInst.PropertySetDefinition
                Dim psDef As PropertySetDefinition = psDid.GetObject(OpenMode.ForRead)
                DotNetSupp.GenStrings.CheckAdd(TblLst, "PS¦" & CType(psDef, Autodesk.Aec.DatabaseServices.DictionaryRecord).Name.ToUpper)
            Next
        Next
        TblLst.Sort()
        Return TblLst
    End Function
End Module
