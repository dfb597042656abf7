' Reads, writes and restructures attribute data attached to drawing entities in three stores:
' extended data, Map object data tables and property sets. Each store is addressed by a key made
' of a two-letter code ("XD", "OD" or "PS"), one separator character and a table name. Every keyed
' method splits the key the same way and branches on the code with Select Case, so an unrecognised
' code does nothing and returns the initial result. GetDataTable and SetDataTable move whole
' tables between entities and a System.Data.DataTable whose rows are matched to entities by a hex
' "Handle" column, while GetDataDict and SetDataDict do the same for one entity as name-to-string
' pairs. CopyData chains TableList, TableCheck, GetDataDict and SetDataDict. Objects are reached
' through ObjectId.GetObject, so callers must already have a transaction open.
Imports System.Collections.Specialized
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Gis.Map
Imports Autodesk.Gis.Map.ObjectData
Imports Autodesk.Gis.Map.Utilities
Imports MapDataType = Autodesk.Gis.Map.Constants.DataType
Imports MapOpenMode = Autodesk.Gis.Map.Constants.OpenMode
Imports PrpDataType = Autodesk.Aec.PropertyData.DataType
Imports OdTable = Autodesk.Gis.Map.ObjectData.Table

Public Module EntityData
    ''' <summary>
    ''' Registered application name used by most extended-data reads and writes here. Several XD
    ''' branches also spell out the same text as a literal instead of using this field, so renaming
    ''' it here alone would make those branches use different data.
    ''' </summary>
    Dim XdaNam As String = "DSMW_XDATA"

    ''' <summary>
    ''' Builds only a property-set key, with the name upper-cased. For example, "Walls" gives
    ''' "PS¦WALLS", which has the same form as the keys that TableList, GetDescriptions and
    ''' PropDataTables return.
    ''' </summary>
    Public Function DataTableKey(ByVal TblNam As String) As String
        Dim StrKey As String = ""

        StrKey = ("PS¦" & TblNam.ToUpper)

        Return StrKey
    End Function

    ''' <summary>
    ''' Produces one DataTable for the keyed store. The first column is a string "Handle" holding
    ''' each entity's handle in uppercase hex, followed by one column per field. XD and OD add a row
    ''' only for entities that actually carry data. PS adds a row for every listed entity unless
    ''' ExiOnl is True. The table is named with the key's code, the separator and the name. If the
    ''' code is unknown, or the XD application is not registered, an unnamed table with no columns
    ''' is returned.
    ''' </summary>
    Public Function GetDataTable(ByVal DatKey As String, ByVal OidLst As List(Of ObjectId), Optional ByVal ExiOnl As Boolean = False) As System.Data.DataTable
        Dim RtnTbl As New System.Data.DataTable

        ' Splits the key at fixed positions. "OD¦PARCELS" gives code "OD" and name "PARCELS". The
        ' character at index 2 is skipped whatever it is, and a key shorter than three characters
        ' makes Substring throw.
        Dim TypNam As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)

        Select Case TypNam
            Case "XD"
                ' The XD branch only runs when XdaNam exists in the registered-application table.
                ' Reading data for an unregistered name is never attempted.
                Dim RegTbl As SymbolTable = SupExtDatabase.ActDbs.RegAppTableId.GetObject(OpenMode.ForRead)

                If RegTbl.Has(XdaNam) Then
                    'Added handle field.
                    Dim XdaTbl As New System.Data.DataTable

                    ' The schema is not known in advance. Columns are added while entities are
                    ' scanned, so the final table holds the union of field names found across all
                    ' listed entities. Values stay strings until FieldAnalyze runs.
                    XdaTbl.Columns.Add("Handle", GetType(String))

                    'added other fields.
                    For Each CurOid As ObjectId In OidLst
                        Dim CurEnt As Entity = CurOid.GetObject(OpenMode.ForRead)

                        ' GetXDataForApplication returns Nothing when the entity has no data for
                        ' this application. Such entities are skipped and get no row.
                        If CurEnt.GetXDataForApplication(XdaNam) IsNot Nothing Then
                            Dim AryNew As Array = CurEnt.GetXDataForApplication(XdaNam).AsArray

                            If AryNew.Length > 0 Then
                                For Each CurTyv As TypedValue In AryNew
                                    ' Group code 1000 marks string items. The leading 1001 item
                                    ' carrying the application name, and any other code, is passed
                                    ' over.
                                    If CurTyv.TypeCode = 1000 Then
                                        Dim ColStr As String = CType(CurTyv.Value, String)
                                        Dim IdxInt As Integer = ColStr.IndexOf("¦")

                                        ' Each item has the form "name¦value". "DIAMETER¦300"
                                        ' gives IdxInt 8, name "DIAMETER" and value "300". Items
                                        ' with no separator (-1) or an empty name (0) are ignored
                                        ' in both passes.
                                        If IdxInt > 0 Then
                                            Dim ColNam As String = ColStr.Substring(0, IdxInt)

                                            ColNam = ColNam.ToUpper

                                            If Not XdaTbl.Columns.Contains(ColNam) Then
                                                XdaTbl.Columns.Add(ColNam, GetType(String))
                                            End If
                                        End If
                                    End If
                                Next

                                ' The row is added only after the column pass for this entity. By
                                ' then every name the value pass writes already exists as a
                                ' column. Cells for names this entity lacks stay DBNull.
                                Dim DatRow As DataRow = XdaTbl.Rows.Add

                                ' The handle is written as uppercase hex, for example handle 4779
                                ' becomes "12AB". SetDataTable and its Select filters look rows up
                                ' in this same form.
                                DatRow("Handle") = CurOid.Handle.Value.ToString("X")

                                For Each CurTyv As TypedValue In AryNew
                                    If CurTyv.TypeCode = 1000 Then
                                        Dim ColStr As String = CType(CurTyv.Value, String)
                                        Dim IdxInt As Integer = ColStr.IndexOf("¦")

                                        If IdxInt > 0 Then
                                            Dim ColNam As String = ColStr.Substring(0, IdxInt)
                                            Dim ColVal As String = ColStr.Substring(IdxInt + 1)

                                            DatRow(ColNam) = ColVal
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next

                    ' The returned table is whatever DotNetSupp.GenDataTable.FieldAnalyze makes of
                    ' the all-string working table. It is then given the XD key as its name, and
                    ' the working table is cleared.
                    RtnTbl = DotNetSupp.GenDataTable.FieldAnalyze(XdaTbl)
                    RtnTbl.TableName = ("XD¦" & TblNam)

                    XdaTbl.Clear()
                    XdaTbl = Nothing
                End If
            Case "OD"
                ' OD columns follow the table's field definitions in order. Character, Point and
                ' UnknownType fields become String, Integer becomes Integer and Real becomes
                ' Double. A field of any other type gets no column.
                RtnTbl.Columns.Add("Handle", GetType(String))

                Using ObjTbl As OdTable = HostMapApplicationServices.Application.ActiveProject.ODTables(TblNam)
                    Dim ObjDef As FieldDefinitions = ObjTbl.FieldDefinitions

                    For ColIdx As Integer = 0 To ObjDef.Count - 1
                        Dim FldDef As FieldDefinition = ObjDef(ColIdx)

                        Select Case FldDef.Type
                            Case MapDataType.Character
                                RtnTbl.Columns.Add(FldDef.Name, GetType(String))
                            Case MapDataType.Integer
                                RtnTbl.Columns.Add(FldDef.Name, GetType(Integer))
                            Case MapDataType.Point
                                RtnTbl.Columns.Add(FldDef.Name, GetType(String))
                            Case MapDataType.Real
                                RtnTbl.Columns.Add(FldDef.Name, GetType(Double))
                            Case MapDataType.UnknownType
                                RtnTbl.Columns.Add(FldDef.Name, GetType(String))
                        End Select
                    Next

                    For Each CurOid As ObjectId In OidLst
                        ' GetObjectTableRecords with index 0 and the final True returns this
                        ' entity's records in the table. When the count is zero the entity gets no
                        ' row, so the table lists only entities that carry this object data.
                        Using ObjRcd As Records = ObjTbl.GetObjectTableRecords(0,
                                                                            CurOid,
                                                                            MapOpenMode.OpenForRead,
                                                                            True)
                            If ObjRcd.Count > 0 Then
                                Dim DatRow As DataRow = RtnTbl.Rows.Add

                                DatRow("Handle") = CurOid.Handle.Value.ToString("X")

                                ' A record's values are paired with field definitions by position,
                                ' so DefIdx selects both the value and its column name. If an
                                ' entity holds several records in the table, each later record
                                ' overwrites the same row's cells.
                                For Each CurRcd As Record In ObjRcd
                                    For DefIdx As Integer = 0 To CurRcd.Count - 1
                                        Dim MapVal As MapValue = CurRcd(DefIdx)
                                        Dim FldDef As FieldDefinition = ObjDef(DefIdx)
                                        Dim ColNam As String = FldDef.Name

                                        ' Only Character, Integer, Point and Real values are
                                        ' written. A value of any other type leaves its cell
                                        ' DBNull.
                                        Select Case MapVal.Type
                                            Case MapDataType.Character
                                                DatRow(ColNam) = MapVal.StrValue
                                            Case MapDataType.Integer
                                                DatRow(ColNam) = MapVal.Int32Value
                                            Case MapDataType.Point
                                                ' Point3d.ToString gives the form "(x,y,z)".
                                                ' Stripping the parentheses stores "1,2,3" for the
                                                ' point (1,2,3).
                                                DatRow(ColNam) = MapVal.Point.ToString.Replace("(", "").Replace(")", "")
                                            Case MapDataType.Real
                                                DatRow(ColNam) = MapVal.DoubleValue.ToString
                                        End Select
                                    Next
                                Next
                            End If
                        End Using
                    Next
                End Using

                RtnTbl.TableName = ("OD¦" & TblNam)
            Case "PS"
                ' PS columns carry an access marker in Caption. The Handle column is marked "RO",
                ' and each property column is marked "RO" or "RW" from its IsReadOnly flag.
                ' SetDataTable later copies the caption into a new property's description.
                Dim PrcCol As System.Data.DataColumn = Nothing

                PrcCol = RtnTbl.Columns.Add("Handle", GetType(String))

                PrcCol.Caption = "RO"

                Dim PrcDct As New Autodesk.Aec.PropertyData.DatabaseServices.DictionaryPropertySetDefinitions(SupExtDatabase.ActDbs)
                ' GetAt looks the definition up by name in the drawing's property set definition
                ' dictionary. The name part of the key must therefore name an existing definition.
                Dim PrcDef As PropertySetDefinition = PrcDct.GetAt(TblNam).GetObject(OpenMode.ForRead)

                ' Text, Integer, Real and TrueFalse properties map to String, Integer, Double and
                ' Boolean columns. Every other property type falls to Case Else and becomes a
                ' String column.
                For Each CurFld As PropertyDefinition In PrcDef.Definitions
                    Select Case CurFld.DataType
                        Case PrpDataType.Text
                            PrcCol = RtnTbl.Columns.Add(CurFld.Name, GetType(String))
                        Case PrpDataType.Integer
                            PrcCol = RtnTbl.Columns.Add(CurFld.Name, GetType(Integer))
                        Case PrpDataType.Real
                            PrcCol = RtnTbl.Columns.Add(CurFld.Name, GetType(Double))
                        Case PrpDataType.TrueFalse
                            PrcCol = RtnTbl.Columns.Add(CurFld.Name, GetType(Boolean))
                        Case Else
                            PrcCol = RtnTbl.Columns.Add(CurFld.Name, GetType(String))
                    End Select

                    If PrcCol IsNot Nothing Then
                        PrcCol.Caption = CType(IIf(CurFld.IsReadOnly, "RO", "RW"), String)
                    End If
                Next

                ' With a Nothing list the PS table holds only the schema: no rows are added and
                ' the Handle column is removed at the Else branch. An empty but non-Nothing list
                ' keeps Handle and yields zero rows.
                If OidLst IsNot Nothing Then
                    For Each CurOid As ObjectId In OidLst
                        Dim ObjPrcSet As ObjectIdCollection = PropertyDataServices.GetPropertySets(CurOid.GetObject(OpenMode.ForRead))

                        ' When ExiOnl is False the condition is always True, so an entity with no
                        ' property sets still gets a row with only its Handle filled. When ExiOnl
                        ' is True, such entities are skipped.
                        If CType(IIf(ExiOnl, ObjPrcSet.Count > 0, True), Boolean) Then
                            Dim DatRow As DataRow = RtnTbl.Rows.Add

                            DatRow("Handle") = CurOid.Handle.Value.ToString("X")

                            For Each SetOid As ObjectId In ObjPrcSet
                                Dim PrcSet As PropertySet = SetOid.GetObject(OpenMode.ForRead)
                                Dim PsdOid As ObjectId = PrcSet.PropertySetDefinition
                                Dim SetDef As PropertySetDefinition = PsdOid.GetObject(OpenMode.ForRead)

                                ' Only sets built from the keyed definition are read. The names
                                ' are compared upper-cased on both sides, so a key from TableList
                                ' ("PS¦WALLS") still matches a definition named "Walls".
                                If DirectCast(SetDef, Autodesk.Aec.DatabaseServices.DictionaryRecord).Name.ToUpper.Equals(TblNam.ToUpper) Then
                                    For Each PrcFld As PropertyDefinition In SetDef.Definitions
                                        If RtnTbl.Columns.Contains(PrcFld.Name) Then
                                            ' Each value is fetched by name through
                                            ' PropertyNameToId and turned into text, then
                                            ' converted back to the column's type. Real and
                                            ' Integer values go through DotNetSupp.GenStrings,
                                            ' List values are kept as text, and TrueFalse or other
                                            ' types leave the cell DBNull.
                                            Dim FldInt As Integer = PrcSet.PropertyNameToId(PrcFld.Name)
                                            Dim FldVal As String = PrcSet.GetAt(FldInt).ToString

                                            Select Case PrcFld.DataType
                                                Case PrpDataType.Real
                                                    DatRow(PrcFld.Name) = DotNetSupp.GenStrings.ToDouble(FldVal)
                                                Case PrpDataType.Integer
                                                    DatRow(PrcFld.Name) = DotNetSupp.GenStrings.ToInteger(FldVal)
                                                Case PrpDataType.List
                                                    DatRow(PrcFld.Name) = FldVal
                                                Case PrpDataType.Text
                                                    If Not IsDBNull(FldVal) Then
                                                        DatRow(PrcFld.Name) = FldVal
                                                    Else
                                                        DatRow(PrcFld.Name) = ""
                                                    End If
                                            End Select
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                Else
                    RtnTbl.Columns.Remove("Handle")
                End If

                RtnTbl.TableName = "PS¦" & TblNam
        End Select

        Return RtnTbl
    End Function

    ''' <summary>
    ''' Writes a table back onto the entities named in its Handle column. A table without a Handle
    ''' column returns False and changes nothing. Each row is found again by filtering on the
    ''' entity's hex handle, and a row is applied only when exactly one row matches. Recognised
    ''' codes return True once their branch finishes.
    ''' </summary>
    Public Function SetDataTable(ByVal DatKey As String, ByVal DatTbl As System.Data.DataTable) As Boolean
        Dim DatRes As Boolean = False

        If DatTbl.Columns.Contains("Handle") Then
            Dim TypNam As String = DatKey.Substring(0, 2)
            Dim TblNam As String = DatKey.Substring(3)
            Dim ObjLst As New List(Of ObjectId)

            For Each DatRow As DataRow In DatTbl.Rows
                ' Every Handle cell is turned into an ObjectId through SupExtObjectId.ObjMix2Oid
                ' before any branch runs. The branches then loop over this list, not over the rows
                ' directly.
                Dim EntOid As ObjectId = SupExtObjectId.ObjMix2Oid(DatRow("Handle"))

                ObjLst.Add(EntOid)
            Next

            Select Case TypNam
                ' XD values are merged into the entity's existing name/value pairs from
                ' SupExtEntity.GetExtended. Names absent from the table are kept, names present
                ' are added or overwritten, and the whole set is written back with SetExtended.
                Case "XD"
                    For Each CurOid As ObjectId In ObjLst
                        Dim CurHan As String = CurOid.Handle.Value.ToString("X")
                        Dim CurEnt As Entity = CurOid.GetObject(OpenMode.ForWrite)
                        Dim CurDct As Dictionary(Of String, String) = SupExtEntity.GetExtended(CurEnt, "DSMW_XDATA")
                        ' The filter text embeds the handle in quotes, for example "Handle =
                        ' '12AB'". It relies on the Handle column using the same uppercase hex
                        ' form that GetDataTable writes.
                        Dim DatSet() As DataRow = DatTbl.Select("Handle = '" & CurHan & "'")

                        If DatSet.Length = 1 Then
                            For Each DatCol As System.Data.DataColumn In DatTbl.Columns
                                If Not DatCol.ColumnName.Equals("Handle") Then
                                    Dim ColNam As String = DatCol.ColumnName
                                    Dim ColVal As String = ""

                                    ' A DBNull cell becomes an empty string. A null in the table
                                    ' therefore clears the stored value instead of leaving it as
                                    ' it was.
                                    If Not IsDBNull(DatSet(0)(ColNam)) Then
                                        ColVal = CType(DatSet(0)(ColNam), String)
                                    End If

                                    If Not CurDct.ContainsKey(ColNam) Then
                                        CurDct.Add(ColNam, ColVal)
                                    Else
                                        CurDct(ColNam) = ColVal
                                    End If
                                End If
                            Next
                        End If

                        ' SetExtended runs for every entity in the list, even when no single row
                        ' matched. In that case the entity's existing pairs are written back
                        ' unchanged.
                        SupExtEntity.SetExtended(CurEnt, CurDct, "DSMW_XDATA")
                    Next

                    DatRes = True
                Case "OD"
                    ' When the table has to be created, its fields are built from the DataTable
                    ' columns in their order, skipping Handle, with AddCol as the insert position.
                    ' Boolean and Int32 become Integer, Double becomes Real, and every other type,
                    ' String included, becomes Character.
                    Dim AddCol As Integer = 0
                    Dim EdtApp As MapApplication = HostMapApplicationServices.Application
                    Dim NewTbl As FieldDefinitions = EdtApp.ActiveProject.MapUtility.NewODFieldDefinitions

                    For Each DatCol As System.Data.DataColumn In DatTbl.Columns
                        If Not DatCol.ColumnName.Equals("Handle") Then
                            Dim DatDef As FieldDefinition = Nothing

                            Select Case DatCol.DataType.Name
                                Case "Boolean"
                                    DatDef = FieldDefinition.Create(DatCol.ColumnName, "", MapDataType.Integer)
                                Case "Double"
                                    DatDef = FieldDefinition.Create(DatCol.ColumnName, "", MapDataType.Real)
                                Case "Integer", "Int32"
                                    DatDef = FieldDefinition.Create(DatCol.ColumnName, "", MapDataType.Integer)
                                Case "String"
                                    DatDef = FieldDefinition.Create(DatCol.ColumnName, "", MapDataType.Character)
                                Case Else
                                    DatDef = FieldDefinition.Create(DatCol.ColumnName, "", MapDataType.Character)
                            End Select

                            NewTbl.AddColumn(DatDef, AddCol)

                            AddCol += 1
                        End If
                    Next

                    ' The table is only added when no table of that name exists. An existing table
                    ' keeps its own fields, and values are later read by those field names from
                    ' the DataTable row.
                    If Not EdtApp.ActiveProject.ODTables.IsTableDefined(TblNam) Then
                        EdtApp.ActiveProject.ODTables.Add(TblNam, NewTbl, "Created by AlreMex C3DTools Convert", False)
                    End If

                    Using ObjTbl As OdTable = EdtApp.ActiveProject.ODTables(TblNam)
                        For Each CurOid As ObjectId In ObjLst
                            Using ObjRcd As Records = ObjTbl.GetObjectTableRecords(0,
                                                                        CurOid,
                                                                        MapOpenMode.OpenForWrite,
                                                                        True)
                                ' Only entities that do not yet hold a record in this table
                                ' receive one. Entities that already have a record are left
                                ' exactly as they were.
                                If ObjRcd.Count = 0 Then
                                    Dim NewRcd As Record = Record.Create

                                    ' InitRecord gives the new record the table's field layout
                                    ' with default values. Fields whose cell is DBNull, or whose
                                    ' row is not found, keep those defaults.
                                    ObjTbl.InitRecord(NewRcd)

                                    Dim ObjDef As FieldDefinitions = ObjTbl.FieldDefinitions

                                    For DefIdx As Integer = 0 To NewRcd.Count - 1
                                        Dim MapVal As MapValue = NewRcd(DefIdx)

                                        Using FldDef As FieldDefinition = ObjDef(DefIdx)
                                            Dim DatHan As String = CurOid.Handle.Value.ToString("X")
                                            Dim DatSet() As DataRow = DatTbl.Select("Handle = '" & DatHan & "'")
                                            If DatSet.Length = 1 AndAlso Not IsDBNull(DatSet(0)(FldDef.Name)) Then
                                                Dim DatVal As String = DatSet(0)(FldDef.Name)

                                                ' Each value is converted according to the record
                                                ' field's own Map type. Integer and Real text is
                                                ' parsed through DotNetSupp.GenStrings, and Point
                                                ' text is parsed into a Point3d by
                                                ' SupExtPoint3d.SetByString. Values of other types
                                                ' are not assigned.
                                                Select Case MapVal.Type
                                                    Case MapDataType.Character
                                                        MapVal.Assign(DatVal)
                                                    Case MapDataType.Integer
                                                        MapVal.Assign(DotNetSupp.GenStrings.ToInteger(DatVal))
                                                    Case MapDataType.Point
                                                        Dim ObjPnt As New Point3d

                                                        SupExtPoint3d.SetByString(ObjPnt, DatVal)

                                                        MapVal.Assign(ObjPnt)
                                                    Case MapDataType.Real
                                                        MapVal.Assign(DotNetSupp.GenStrings.ToDouble(DatVal))
                                                End Select
                                            End If
                                        End Using
                                    Next

                                    ' AddRecord attaches the filled record to the entity. It must
                                    ' come after all values are assigned.
                                    ObjTbl.AddRecord(NewRcd, CurOid)
                                End If
                            End Using
                        Next
                    End Using

                    DatRes = True
                Case "PS"
                    ' Collects the distinct runtime class names of the listed entities. This list
                    ' becomes the new definition's applies-to filter, so the definition can be
                    ' attached to exactly these kinds of objects.
                    Dim AppLst As New Specialized.StringCollection

                    For Each CurOid As ObjectId In ObjLst
                        If Not AppLst.Contains(CurOid.ObjectClass.Name) Then
                            AppLst.Add(CurOid.ObjectClass.Name)
                        End If
                    Next

                    Dim PrcDef As New PropertySetDefinition

                    PrcDef.SetToStandard(SupExtDatabase.ActDbs)
                    PrcDef.SubSetDatabaseDefaults(SupExtDatabase.ActDbs)
                    PrcDef.Description = "Created by AlreMex C3DTools"
                    PrcDef.SetAppliesToFilter(AppLst, False)

                    For Each DatCol As System.Data.DataColumn In DatTbl.Columns
                        If Not DatCol.ColumnName.Equals("Handle") Then
                            Dim NewDef As New PropertyDefinition

                            NewDef.SetToStandard(SupExtDatabase.ActDbs)
                            NewDef.SubSetDatabaseDefaults(SupExtDatabase.ActDbs)
                            NewDef.Name = DatCol.ColumnName
                            ' The column Caption becomes the property description. A table from
                            ' GetDataTable therefore stores "RO" or "RW" as descriptions.
                            NewDef.Description = DatCol.Caption

                            ' Column types map to property types: Boolean to TrueFalse, Double to
                            ' Real, Int32 to Integer, and everything else to Text.
                            Select Case DatCol.DataType.Name
                                Case "Boolean"
                                    NewDef.DataType = PrpDataType.TrueFalse
                                Case "Double"
                                    NewDef.DataType = PrpDataType.Real
                                Case "Integer", "Int32"
                                    NewDef.DataType = PrpDataType.Integer
                                Case "String"
                                    NewDef.DataType = PrpDataType.Text
                                Case Else
                                    NewDef.DataType = PrpDataType.Text
                            End Select

                            PrcDef.Definitions.Add(NewDef)
                        End If
                    Next

                    Dim PrcDct As New Autodesk.Aec.PropertyData.DatabaseServices.DictionaryPropertySetDefinitions(SupExtDatabase.ActDbs)

                    ' All PS writing happens only when no definition of this name exists yet. For
                    ' an existing name, no definition is created, no set is attached and no value
                    ' is written, but the method still returns True.
                    If Not PrcDct.Has(TblNam, SupExtEditor.ActTrn) Then
                        PrcDct.AddNewRecord(TblNam, PrcDef)
                        ' AddNewlyCreatedDBObject registers the stored definition with the active
                        ' transaction. It must follow AddNewRecord, which gives the definition its
                        ' place in the dictionary.
                        SupExtEditor.ActTrn.AddNewlyCreatedDBObject(PrcDef, True)

                        For Each EntOid As ObjectId In ObjLst
                            Dim CurEnt As Entity = SupExtEditor.ActTrn.GetObject(EntOid, OpenMode.ForWrite)

                            ' After the new definition is attached, the entity's sets are scanned
                            ' to find the one built from it. The definition name is compared
                            ' case-sensitively here.
                            PropertyDataServices.AddPropertySet(CurEnt, PrcDef.Id)

                            Dim PrcLst As ObjectIdCollection = PropertyDataServices.GetPropertySets(CurEnt)

                            For Each CurOid As ObjectId In PrcLst
                                Dim PrcSet As PropertySet = CurOid.GetObject(OpenMode.ForWrite)
                                Dim PsdOid As ObjectId = PrcSet.PropertySetDefinition
                                Dim CurPsd As PropertySetDefinition = PsdOid.GetObject(OpenMode.ForWrite)

                                If DirectCast(CurPsd, Autodesk.Aec.DatabaseServices.DictionaryRecord).Name = TblNam Then
                                    Dim PrcDsd As PropertySetDataCollection = PrcSet.PropertySetData

                                    ' The data entry and the property definition are paired by
                                    ' position PsdIdx. Each value is then read from the matching
                                    ' row by the definition's name.
                                    For PsdIdx As Integer = 0 To PrcDsd.Count - 1
                                        Dim PdfDef As PropertyDefinition = CurPsd.Definitions(PsdIdx)
                                        Dim DatHan As String = EntOid.Handle.Value.ToString("X")
                                        Dim DatSet() As DataRow = DatTbl.Select("Handle = '" & DatHan & "'")

                                        If DatSet.Length = 1 Then
                                            Dim PdfDat As PropertySetData = PrcDsd(PsdIdx)

                                            ' DBNull cells are skipped, leaving the property's
                                            ' default. TrueFalse, Integer, Real and Text values
                                            ' are converted through DotNetSupp.GenStrings where
                                            ' needed, and other property types are not written.
                                            If Not IsDBNull(DatSet(0)(PdfDef.Name)) Then
                                                Dim DatVal As String = DatSet(0)(PdfDef.Name)

                                                Select Case PdfDef.DataType
                                                    Case PrpDataType.TrueFalse
                                                        PdfDat.SetData(DotNetSupp.GenStrings.ToBoolean(DatVal))
                                                    Case PrpDataType.Integer
                                                        PdfDat.SetData(DotNetSupp.GenStrings.ToInteger(DatVal))
                                                    Case PrpDataType.Real
                                                        PdfDat.SetData(DotNetSupp.GenStrings.ToDouble(DatVal))
                                                    Case PrpDataType.Text
                                                        PdfDat.SetData(DatVal)
                                                End Select
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        Next
                    End If

                    DatRes = True
            End Select
        End If

        Return DatRes
    End Function

    ''' <summary>
    ''' For every key found on the source entity, the keyed definition's applies-to filter is first
    ''' widened to cover both entities' classes. The source's name/value pairs are then written to
    ''' the target through the same key. The result is True in every case that returns.
    ''' </summary>
    Public Function CopyData(ByVal SrcOid As ObjectId, ByVal TarOid As ObjectId) As Boolean
        Dim TblLst As List(Of String) = TableList(SrcOid)

        For Each CurTbl As String In TblLst
            Dim ObjLst As New List(Of ObjectId)(New ObjectId() {SrcOid, TarOid})

            TableCheck(CurTbl, ObjLst)

            Dim CurDic As Dictionary(Of String, String) = GetDataDict(SrcOid, CurTbl)

            SetDataDict(TarOid, CurTbl, CurDic)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Adds one field to the keyed store. XD adds an empty entry to each listed entity that lacks
    ''' the name, and without a list nothing happens. OD appends a field to the table, and PS adds a
    ''' property definition. ColTyp is matched only against "Double", "Integer" and "String".
    ''' </summary>
    Public Sub FieldAdd(ByVal DatKey As String,
                        ByVal ColNam As String,
                        ByVal ColTyp As String,
                        ByVal ColDes As String,
                        Optional ByVal OidLst As List(Of ObjectId) = Nothing)

        Dim TypNam As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)

        Select Case TypNam
            Case "XD"
                If OidLst IsNot Nothing Then
                    For Each CurOid As ObjectId In OidLst
                        Dim CurEnt As Entity = CurOid.GetObject(OpenMode.ForWrite)
                        Dim CurDct As Dictionary(Of String, String) = SupExtEntity.GetExtended(CurEnt, "DSMW_XDATA")

                        ' Entities that already have this name are not rewritten, so an existing
                        ' value is kept.
                        If Not CurDct.ContainsKey(ColNam) Then
                            CurDct.Add(ColNam, "")

                            SupExtEntity.SetExtended(CurEnt, CurDct, "DSMW_XDATA")
                        End If
                    Next
                End If
            Case "OD"
                Dim EdtApp As MapApplication = HostMapApplicationServices.Application

                Using ObjTbl As OdTable = EdtApp.ActiveProject.ODTables(TblNam)
                    Dim ObjDef As FieldDefinitions = ObjTbl.FieldDefinitions

                    ' GetColumnIndex returns -1 when the name is absent. The field is appended at
                    ' index Count, after all existing fields, and UpdateTable then applies the
                    ' changed definitions to the table.
                    If ObjDef.GetColumnIndex(ColNam) = -1 Then
                        Dim FldDef As FieldDefinition = Nothing

                        Select Case ColTyp
                            Case "Double"
                                FldDef = FieldDefinition.Create(ColNam, ColDes, MapDataType.Real)
                            Case "Integer"
                                FldDef = FieldDefinition.Create(ColNam, ColDes, MapDataType.Integer)
                            Case "String"
                                FldDef = FieldDefinition.Create(ColNam, ColDes, MapDataType.Character)
                        End Select

                        ObjDef.AddColumn(FldDef, ObjDef.Count)
                    End If

                    EdtApp.ActiveProject.ODTables.UpdateTable(TblNam, ObjDef)
                End Using
            Case "PS"
                Dim PrcDct As New Autodesk.Aec.PropertyData.DatabaseServices.DictionaryPropertySetDefinitions(SupExtDatabase.ActDbs)
                Dim PrcDef As PropertySetDefinition = PrcDct.GetAt(TblNam).GetObject(OpenMode.ForRead)

                ' Definitions.IndexOf returns -1 for a missing name. The definition is opened
                ' ForRead and must be upgraded to write before a property is added to it.
                If PrcDef.Definitions.IndexOf(ColNam) = -1 Then
                    PrcDef.UpgradeOpen()

                    Using FldDef As New PropertyDefinition
                        FldDef.SetToStandard(SupExtDatabase.ActDbs)
                        FldDef.SubSetDatabaseDefaults(SupExtDatabase.ActDbs)
                        FldDef.Name = ColNam
                        FldDef.Description = ColDes

                        Select Case ColTyp
                            Case "Double"
                                FldDef.DataType = PrpDataType.Real
                            Case "Integer"
                                FldDef.DataType = PrpDataType.Integer
                            Case "String"
                                FldDef.DataType = PrpDataType.Text
                        End Select

                        ' The new property is made visible and writable, so GetDataTable will
                        ' caption its column "RW".
                        FldDef.IsVisible = True
                        FldDef.IsReadOnly = False
                        PrcDef.Definitions.Add(FldDef)
                    End Using
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Removes one field from the keyed store. XD drops the name from each listed entity that has
    ''' it and rewrites that entity's data. OD removes the field from the table definition, and PS
    ''' removes the property from the definition.
    ''' </summary>
    Public Sub FieldDelete(ByVal DatKey As String,
                           ByVal ColNam As String,
                           Optional ByVal OidLst As List(Of ObjectId) = Nothing)

        Dim TypNam As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)

        Select Case TypNam
            Case "XD"
                If OidLst IsNot Nothing Then
                    For Each CurOid As ObjectId In OidLst
                        Dim CurEnt As Entity = CurOid.GetObject(OpenMode.ForWrite)
                        Dim CurDct As Dictionary(Of String, String) = SupExtEntity.GetExtended(CurEnt, "DSMW_XDATA")

                        If CurDct.ContainsKey(ColNam) Then
                            CurDct.Remove(ColNam)

                            SupExtEntity.SetExtended(CurEnt, CurDct, "DSMW_XDATA")
                        End If
                    Next
                End If
            Case "OD"
                Dim EdtApp As MapApplication = HostMapApplicationServices.Application

                Using ObjTbl As OdTable = EdtApp.ActiveProject.ODTables(TblNam)
                    Dim ObjDef As FieldDefinitions = ObjTbl.FieldDefinitions
                    ' The field is removed by the index found for its name, and UpdateTable then
                    ' pushes the shortened definitions to the table.
                    Dim CulRmv As Integer = ObjDef.GetColumnIndex(ColNam)

                    ObjDef.RemoveColumn(CulRmv)
                    EdtApp.ActiveProject.ODTables.UpdateTable(TblNam, ObjDef)
                End Using
            Case "PS"
                Dim PrcDct As New Autodesk.Aec.PropertyData.DatabaseServices.DictionaryPropertySetDefinitions(SupExtDatabase.ActDbs)
                Dim PrcDef As PropertySetDefinition = PrcDct.GetAt(TblNam).GetObject(OpenMode.ForRead)

                ' The definition is only upgraded to write when the property exists. A missing
                ' name leaves it untouched.
                If PrcDef.Definitions.IndexOf(ColNam) <> -1 Then
                    PrcDef.UpgradeOpen()
                    PrcDef.RemoveField(ColNam)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Returns only the schema of the keyed store as unattached DataColumns; no data rows are read.
    ''' OD uses the same type mapping as GetDataTable. For PS, only TrueFalse, Integer and Text are
    ''' mapped explicitly, so Real properties fall to Case Else and are listed as String.
    ''' </summary>
    Public Function FieldList(ByVal DatKey As String) As List(Of System.Data.DataColumn)
        Dim DatLst As New List(Of System.Data.DataColumn)
        Dim TypNam As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)

        Select Case TypNam
            Case "XD"
                Dim ColStr As New List(Of String)
                Dim TypLst As New List(Of TypedValue)

                ' Group code 1001 with the key's name selects entities that carry extended data
                ' for that application. Here the name part of the key, not XdaNam, serves as the
                ' application name.
                TypLst.Add(New TypedValue(1001, TblNam))

                Dim Filtre As New SelectionFilter(TypLst.ToArray)
                Dim SynSet As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(
                    New SelectionFilter(TypLst.ToArray))

                ' SelectAll leaves Value as Nothing when no entity matches, and an empty list is
                ' then returned for XD.
                If SynSet.Value IsNot Nothing Then
                    Dim SynIds() As ObjectId = SynSet.Value.GetObjectIds

                    For SynIdx As Integer = 0 To SynIds.Length - 1
                        Dim CurOid As ObjectId = SynIds(SynIdx)
                        Dim CurEnt As Entity = CurOid.GetObject(OpenMode.ForRead)
                        Dim AryNew As Array = CurEnt.GetXDataForApplication(TblNam).AsArray

                        If AryNew.Length > 0 Then
                            For Each CurTyv As TypedValue In AryNew
                                If CurTyv.TypeCode = 1000 Then
                                    Dim ColStr2 As String = CType(CurTyv.Value, String)
                                    Dim IdxInt As Integer = ColStr2.IndexOf("¦")

                                    If IdxInt > 0 Then
                                        Dim ColNam As String = ColStr2.Substring(0, IdxInt)

                                        ' Names are kept in first-seen order without the
                                        ' upper-casing GetDataTable applies. ColStr.Contains
                                        ' compares case-sensitively, so "Dia" and "DIA" become two
                                        ' separate columns.
                                        If Not ColStr.Contains(ColNam) Then
                                            DatLst.Add(New System.Data.DataColumn(ColNam, GetType(String)))
                                            ColStr.Add(ColNam)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            Case "OD"
                Using ObjTbl As OdTable = HostMapApplicationServices.Application.ActiveProject.ODTables(TblNam)
                    Dim ObjDef As FieldDefinitions = ObjTbl.FieldDefinitions

                    For ColIdx As Integer = 0 To ObjDef.Count - 1
                        Dim ColDef As FieldDefinition = ObjDef(ColIdx)

                        Select Case ColDef.Type
                            Case MapDataType.Character
                                DatLst.Add(New System.Data.DataColumn(ColDef.Name, GetType(String)))
                            Case MapDataType.Integer
                                DatLst.Add(New System.Data.DataColumn(ColDef.Name, GetType(Integer)))
                            Case MapDataType.Point
                                DatLst.Add(New System.Data.DataColumn(ColDef.Name, GetType(String)))
                            Case MapDataType.Real
                                DatLst.Add(New System.Data.DataColumn(ColDef.Name, GetType(Double)))
                            Case MapDataType.UnknownType
                                DatLst.Add(New System.Data.DataColumn(ColDef.Name, GetType(String)))
                        End Select
                    Next
                End Using
            Case "PS"
                Dim PrcDct As New Autodesk.Aec.PropertyData.DatabaseServices.DictionaryPropertySetDefinitions(SupExtDatabase.ActDbs)
                Dim PrcDef As PropertySetDefinition = PrcDct.GetAt(TblNam).GetObject(OpenMode.ForRead)

                For Each CurFld As PropertyDefinition In PrcDef.Definitions
                    Select Case CurFld.DataType
                        Case PrpDataType.TrueFalse
                            DatLst.Add(New System.Data.DataColumn(CurFld.Name, GetType(Boolean)))
                        Case PrpDataType.Integer
                            DatLst.Add(New System.Data.DataColumn(CurFld.Name, GetType(Integer)))
                        Case PrpDataType.Text
                            DatLst.Add(New System.Data.DataColumn(CurFld.Name, GetType(String)))
                        Case Else
                            DatLst.Add(New System.Data.DataColumn(CurFld.Name, GetType(String)))
                    End Select
                Next
        End Select

        Return DatLst
    End Function

    ''' <summary>
    ''' Renames one field in the keyed store. XD renames the entry on each listed entity that has
    ''' OldNam, using SupExtDictionary.Rename. OD renames the field definition and updates the
    ''' table, and PS renames the property definition in place.
    ''' </summary>
    Public Sub FieldRename(ByVal DatKey As String,
                           ByVal OldNam As String,
                           ByVal NewNam As String,
                           Optional ByVal OidLst As List(Of ObjectId) = Nothing)

        Dim TypNam As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)

        Select Case TypNam
            Case "XD"
                If OidLst IsNot Nothing Then
                    For Each CurOid As ObjectId In OidLst
                        Dim CurEnt As Entity = CurOid.GetObject(OpenMode.ForWrite)
                        Dim CurDct As Dictionary(Of String, String) = SupExtEntity.GetExtended(CurEnt, "DSMW_XDATA")

                        If CurDct.ContainsKey(OldNam) Then
                            SupExtDictionary.Rename(CurDct, OldNam, NewNam)

                            SupExtEntity.SetExtended(CurEnt, CurDct, "DSMW_XDATA")
                        End If
                    Next
                End If
            Case "OD"
                Dim EdtApp As MapApplication = HostMapApplicationServices.Application

                Using ObjTbl As OdTable = EdtApp.ActiveProject.ODTables(TblNam)
                    Dim ObjDef As FieldDefinitions = ObjTbl.FieldDefinitions
                    ' The field is taken by its index, given the new name, put back at the same
                    ' index, and the definitions are then applied with UpdateTable. Field order
                    ' and types are unchanged.
                    Dim CulRmv As Integer = ObjDef.GetColumnIndex(OldNam)
                    Dim FldDef As FieldDefinition = ObjDef(CulRmv)

                    FldDef.Name = NewNam
                    ObjDef.SetColumn(FldDef, CulRmv)
                    EdtApp.ActiveProject.ODTables.UpdateTable(TblNam, ObjDef)
                End Using
            Case "PS"
                Dim PrcDct As New Autodesk.Aec.PropertyData.DatabaseServices.DictionaryPropertySetDefinitions(SupExtDatabase.ActDbs)
                Dim PrcDef As PropertySetDefinition = PrcDct.GetAt(TblNam).GetObject(OpenMode.ForRead)
                Dim CulRmv As Integer = PrcDef.Definitions.IndexOf(OldNam)

                ' IndexOf returns -1 for an unknown name, in which case nothing is renamed.
                ' Otherwise the definition is opened for write before the property's Name is
                ' changed.
                If CulRmv >= 0 Then
                    Dim PrpDef As PropertyDefinition = PrcDef.Definitions(CulRmv)

                    PrcDef.UpgradeOpen()
                    PrpDef.Name = NewNam
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Returns one entity's values in the keyed store as name-to-text pairs. The dictionary is
    ''' built case-insensitive for OD and PS, while XD returns the dictionary produced by
    ''' SupExtEntity.GetExtended instead. When the entity has no data in the store, the result is
    ''' empty.
    ''' </summary>
    Public Function GetDataDict(ByVal EntOid As ObjectId,
                                ByVal DatKey As String) As Dictionary(Of String, String)
        Dim DatDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim CurEnt As Entity = EntOid.GetObject(OpenMode.ForRead)
        Dim TypNam As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)

        Select Case TypNam
            Case "XD" 'Retrieves entity ExId data into Dictionary.
                DatDic = SupExtEntity.GetExtended(CurEnt, "DSMW_XDATA")
            Case "OD" 'Retrieves entity ObData into Dictionary.
                Using CurTbl As OdTable = HostMapApplicationServices.Application.ActiveProject.ODTables(TblNam)
                    Using CurRcd As Records = CurTbl.GetObjectTableRecords(0,
                                                                        EntOid,
                                                                        MapOpenMode.OpenForRead,
                                                                        True)
                        If CurRcd.Count > 0 Then
                            Dim CurDef As FieldDefinitions = CurTbl.FieldDefinitions

                            For Each RcdEls As Record In CurRcd
                                For RcdCnt As Integer = 0 To RcdEls.Count - 1
                                    Dim CurStr As String = ""
                                    Dim CurVal As MapValue = RcdEls(RcdCnt)
                                    Dim CurDef2 As FieldDefinition = CurDef(RcdCnt)

                                    ' Values become text by Map type. Points go through
                                    ' SupExtPoint3d.ToStringXYZ, and other types leave an empty
                                    ' string. The indexer assignment means a later record
                                    ' overwrites the same name from an earlier one.
                                    Select Case CurVal.Type
                                        Case (MapDataType.Character)
                                            CurStr = CurVal.StrValue
                                        Case (MapDataType.Integer)
                                            CurStr = CurVal.Int32Value.ToString
                                        Case (MapDataType.Point)
                                            CurStr = SupExtPoint3d.ToStringXYZ(CurVal.Point, "")
                                        Case (MapDataType.Real)
                                            CurStr = CurVal.DoubleValue.ToString
                                    End Select

                                    DatDic(CurDef2.Name) = CurStr
                                Next
                            Next
                        End If
                    End Using
                End Using
            Case "PS"
                ' Reads only the property set whose definition the key names.
                For Each CurOid As ObjectId In PropertyDataServices.GetPropertySets(CurEnt)
                    Dim CurSet As PropertySet = CurOid.GetObject(OpenMode.ForRead)
                    Dim PsdOid As ObjectId = CurSet.PropertySetDefinition
                    Dim CurPsd As PropertySetDefinition = PsdOid.GetObject(OpenMode.ForRead)
                    Dim SdxCol As PropertySetDataCollection = CurSet.PropertySetData

                    ' Only the set built from the keyed definition is read, matched by upper-cased
                    ' name. Data entries and definitions are paired by position, and each value is
                    ' turned into text with GetData.ToString.
                    If DirectCast(CurPsd, Autodesk.Aec.DatabaseServices.DictionaryRecord).Name.ToUpper = TblNam.ToUpper Then
                        For SdxCnt As Integer = 0 To SdxCol.Count - 1
                            Dim CurPdf As Object = CurPsd.Definitions(SdxCnt)
                            Dim CurPrp As String = SdxCol(SdxCnt).GetData.ToString

                            DatDic.Add(CurPdf.Name, CurPrp)
                        Next
                    End If
                Next
        End Select

        Return DatDic
    End Function

    ''' <summary>
    ''' Gathers one DataTable per object data table and one per property set definition in use. The
    ''' set is named after the drawing file name without ".dwg", and no XD table is included.
    ''' Without a list, an empty list is used, so every table has columns and a Handle column but no
    ''' rows.
    ''' </summary>
    Public Function GetDataSet(Optional ByVal OidLst As List(Of ObjectId) = Nothing) As System.Data.DataSet
        Dim RtnSet As New System.Data.DataSet(SupExtEditor.DwgName(SupExtEditor.ActEdt).Replace(".dwg", ""))
        Dim DstTbl As System.Data.DataTable = Nothing

        If OidLst Is Nothing Then
            OidLst = New List(Of ObjectId)
        End If

        For Each CurTbl As String In HostMapApplicationServices.Application.ActiveProject.ODTables.GetTableNames
            DstTbl = GetDataTable("OD¦" & CurTbl.ToUpper, OidLst)
            RtnSet.Tables.Add(DstTbl)
        Next

        For Each CurTbl As String In New Autodesk.Aec.PropertyData.DatabaseServices.DictionaryPropertySetDefinitions(SupExtDatabase.ActDbs).NamesInUse
            DstTbl = GetDataTable("PS¦" & CurTbl, OidLst)
            RtnSet.Tables.Add(DstTbl)
        Next

        Return RtnSet
    End Function

    ''' <summary>
    ''' Maps every available key to a description. XD maps to an empty string, OD maps to the
    ''' table's own name and PS maps to the definition's Description. Keys are upper-cased in the
    ''' same way as TableList, and Dictionary.Add throws if two keys come out equal.
    ''' </summary>
    Public Function GetDescriptions() As Dictionary(Of String, String)
        Dim RtnLst As New Dictionary(Of String, String)
        Dim RegTbl As SymbolTable = SupExtDatabase.ActDbs.RegAppTableId.GetObject(OpenMode.ForRead)

        If RegTbl.Has(XdaNam) = True Then
            RtnLst.Add("XD¦" & XdaNam.ToUpper, "")
        End If

        Dim EdtApp As MapApplication = HostMapApplicationServices.Application

        For Each TblNam As String In EdtApp.ActiveProject.ODTables.GetTableNames
            Using ObjTbl As OdTable = EdtApp.ActiveProject.ODTables(TblNam)
                RtnLst.Add("OD¦" & ObjTbl.Name.ToUpper, ObjTbl.Name)
            End Using
        Next

        Dim ProDct As New Autodesk.Aec.PropertyData.DatabaseServices.DictionaryPropertySetDefinitions(SupExtDatabase.ActDbs)

        For Each TblNam As String In ProDct.NamesInUse
            Dim PrcOid As ObjectId = ProDct.GetAt(TblNam)
            Dim PrcDef As PropertySetDefinition = PrcOid.GetObject(OpenMode.ForRead)

            RtnLst.Add("PS¦" & DirectCast(PrcDef, Autodesk.Aec.DatabaseServices.DictionaryRecord).Name.ToUpper, PrcDef.Description)
        Next

        Return RtnLst
    End Function

    ''' <summary>
    ''' Returns the entities carrying data in the keyed store. XD selects drawing-wide by the key's
    ''' name as application name. OD and PS walk only model space. The PS branch keeps any entity
    ''' with at least one property set of any definition, not only the keyed one.
    ''' </summary>
    Public Function GetObjectIds(ByVal DatKey As String) As List(Of ObjectId)
        Dim RtnLst As New List(Of ObjectId)
        Dim TypNam As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)

        Select Case TypNam
            Case "XD"
                Dim TypLst As New List(Of TypedValue)

                TypLst.Add(New TypedValue(1001, TblNam))

                Dim Filtre As New SelectionFilter(TypLst.ToArray)
                Dim ExtSet As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(
                    New SelectionFilter(TypLst.ToArray))

                If ExtSet.Value IsNot Nothing Then RtnLst.AddRange(ExtSet.Value.GetObjectIds)
            Case "OD"
                Dim CurBtr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                Using ObjTbl As OdTable = HostMapApplicationServices.Application.ActiveProject.ODTables(TblNam)
                    For Each CurOid As ObjectId In CurBtr
                        Using ObjRcd As Records = ObjTbl.GetObjectTableRecords(0,
                                                                            CurOid,
                                                                            MapOpenMode.OpenForRead,
                                                                            True)
                            ' Records are opened read-only just to count them. An entity is listed
                            ' when it holds one or more records in the table.
                            If ObjRcd.Count > 0 Then
                                RtnLst.Add(CurOid)
                            End If
                        End Using
                    Next
                End Using
            Case "PS"
                Dim CurBtr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                For Each CurOid As ObjectId In CurBtr
                    If PropertyDataServices.GetPropertySets(CurOid.GetObject(OpenMode.ForRead)).Count > 0 Then
                        RtnLst.Add(CurOid)
                    End If
                Next
        End Select

        Return RtnLst
    End Function

    ''' <summary>
    ''' Gives an entity an empty data slot in the keyed store. XD writes one "name¦" item per field
    ''' that FieldList reports, but only when the entity has no data for XdaNam. OD adds one default
    ''' record when none exists. PS attaches the keyed definition only to entities with no property
    ''' sets at all. Only a completed XD write returns True.
    ''' </summary>
    Public Function Initialize(ByVal EntOid As ObjectId, ByVal DatKey As String) As Boolean
        Dim EncRes As Boolean = False
        Dim CurEnt As Entity = EntOid.GetObject(OpenMode.ForWrite)
        Dim TypNam As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)

        Select Case TypNam
            Case "XD" 'Creates entity ExId data.
                If CurEnt.GetXDataForApplication(XdaNam) Is Nothing Then
                    ' The application name is registered through SupExtDatabase.RegAppAdd before
                    ' the buffer is assigned. Extended data can only be stored under a registered
                    ' application name.
                    SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, XdaNam)

                    Dim DatCol As List(Of System.Data.DataColumn) = FieldList(DatKey)
                    Dim ColNam As List(Of String) = DotNetSupp.GenDataTable.Names(DatCol)

                    Using BglBuf As New ResultBuffer
                        BglBuf.Add(New TypedValue(1001, XdaNam))

                        For Each CurCol As String In ColNam
                            ' The value after the separator is left empty. GetDataTable later
                            ' reads this as the field name with an empty value, for example
                            ' "DIAMETER¦".
                            Dim ColNew As String = CurCol & "¦" & ""

                            BglBuf.Add(New TypedValue(1000, ColNew))
                        Next

                        If Not CurEnt.IsWriteEnabled Then CurEnt.UpgradeOpen()
                        ' Assigning XData stores the buffer for the application it names. The
                        ' first item must be the 1001 application-name entry added above.
                        CurEnt.XData = BglBuf

                        EncRes = True
                    End Using
                End If
            Case "OD" 'Creates entity ObData initial Record.
                Using ObjTbl As OdTable = HostMapApplicationServices.Application.ActiveProject.ODTables(TblNam)
                    Using ObjRcd As Records = ObjTbl.GetObjectTableRecords(0,
                                                                        EntOid,
                                                                        MapOpenMode.OpenForWrite,
                                                                        True)
                        If ObjRcd.Count = 0 Then
                            Using NewRcd As Record = Record.Create
                                ObjTbl.InitRecord(NewRcd)
                                ObjTbl.AddRecord(NewRcd, EntOid)
                            End Using
                        End If
                    End Using
                End Using
            Case "PS"  'Creates entity PropertySet record.
                Dim PrcDct As New Autodesk.Aec.PropertyData.DatabaseServices.DictionaryPropertySetDefinitions(SupExtDatabase.ActDbs)

                If PrcDct.Has(TblNam, SupExtEditor.ActTrn) Then
                    Dim PrcOid As ObjectId = PrcDct.GetAt(TblNam)
                    Dim PrcLst As ObjectIdCollection = PropertyDataServices.GetPropertySets(CurEnt)

                    ' Any existing property set, of any definition, prevents attaching the keyed
                    ' one.
                    If PrcLst.Count = 0 Then
                        PropertyDataServices.AddPropertySet(CurEnt, PrcOid)
                    End If
                End If
        End Select

        Return EncRes
    End Function

    ''' <summary>
    ''' Ensures a property set definition with the given name exists, creating one with an
    ''' applies-to filter built from the given class names. The returned key is "PS¦" plus the name
    ''' as given, not upper-cased. An existing definition is left untouched.
    ''' </summary>
    Public Function SetDataInit(ByVal TblNam As String, Optional ByVal ObjLst As List(Of String) = Nothing) As String
        Dim TabNam As String = ""

        TabNam = "PS¦" & TblNam

        Dim ActDbs As Database = SupExtDatabase.ActDbs
        Dim PrcDct As New Autodesk.Aec.PropertyData.DatabaseServices.DictionaryPropertySetDefinitions(ActDbs)

        If Not PrcDct.Has(TblNam, SupExtEditor.ActTrn) Then
            Dim PrcDef As New Autodesk.Aec.PropertyData.DatabaseServices.PropertySetDefinition

            PrcDef.SetToStandard(ActDbs)
            PrcDef.SubSetDatabaseDefaults(ActDbs)
            PrcDef.Description = "C3DTools Created DataTable"

            Dim CurApp As New StringCollection

            If ObjLst IsNot Nothing Then
                For Each CurObj As String In ObjLst
                    CurApp.Add(CurObj)
                Next
            End If

            PrcDef.SetAppliesToFilter(CurApp, False)
            PrcDct.AddNewRecord(TblNam, PrcDef)
            SupExtEditor.ActTrn.AddNewlyCreatedDBObject(PrcDef, True)
        End If

        Return TabNam
    End Function

    ''' <summary>
    ''' Writes name/value pairs onto one entity in the keyed store. XD merges them into the existing
    ''' pairs. OD replaces all of the entity's records in the table with one new record, and PS
    ''' attaches the definition if needed and fills matching properties. The result is True for OD,
    ''' and for PS when the definition exists, and False otherwise.
    ''' </summary>
    Public Function SetDataDict(ByVal EntOid As ObjectId,
                                ByVal DatKey As String,
                                ByVal DatDic As Dictionary(Of String, String)) As Boolean
        Dim EncRes As Boolean = False
        Dim TypNam As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)
        Dim CurEnt As Entity = EntOid.GetObject(OpenMode.ForWrite)

        Select Case TypNam
            Case "XD" 'Sets entity entity Name value pairs to ExId dictionary.
                Dim EntDic As Dictionary(Of String, String) = SupExtEntity.GetExtended(CurEnt, "DSMW_XDATA")

                For Each DatEls As KeyValuePair(Of String, String) In DatDic
                    If Not EntDic.ContainsKey(DatEls.Key) Then
                        EntDic.Add(DatEls.Key, DatEls.Value)
                    Else
                        ' Indexing DatDic with the pair's own key yields the same value as
                        ' DatEls.Value.
                        EntDic(DatEls.Key) = DatDic(DatEls.Key)
                    End If
                Next

                SupExtEntity.SetExtended(CurEnt, EntDic, "DSMW_XDATA")
            Case "OD" 'Sets entity ObData value to any column name with the data.
                Using ObjTbl As OdTable = HostMapApplicationServices.Application.ActiveProject.ODTables(TblNam)
                    Using ObjRcd As Records = ObjTbl.GetObjectTableRecords(0,
                                                                                           EntOid,
                                                                                           MapOpenMode.OpenForWrite,
                                                                                           True)

                        ' Every existing record is removed before a single new one is added, so
                        ' afterwards the entity holds exactly one record in this table. Each
                        ' MoveNext step removes one record through the Records collection.
                        If ObjRcd.Count > 0 Then
                            Dim RcdEnm As IEnumerator = ObjRcd.GetEnumerator

                            While RcdEnm.MoveNext
                                ObjRcd.RemoveRecord()
                            End While
                        End If

                        Dim DatRcd As Record = Record.Create

                        ' InitRecord gives the new record the table's layout and defaults. Fields
                        ' without a matching dictionary name, or with a Nothing value, keep those
                        ' defaults.
                        ObjTbl.InitRecord(DatRcd)

                        Dim ObjDef As FieldDefinitions = ObjTbl.FieldDefinitions

                        For DefIdx As Integer = 0 To DatRcd.Count - 1
                            Dim ObjVal As MapValue = DatRcd(DefIdx)

                            Using ObjDef2 As FieldDefinition = ObjDef(DefIdx)
                                ' Field names are looked up with DatDic's own comparer. A
                                ' dictionary from GetDataDict for OD or PS ignores case, so
                                ' "Diameter" finds the key "DIAMETER".
                                If ObjDef2.Name IsNot Nothing AndAlso DatDic.ContainsKey(ObjDef2.Name) Then
                                    Dim DatVal As String = DatDic(ObjDef2.Name)

                                    If DatVal IsNot Nothing Then
                                        Select Case ObjVal.Type
                                            Case MapDataType.Character
                                                ObjVal.Assign(DatVal)
                                            Case MapDataType.Integer
                                                ObjVal.Assign(DotNetSupp.GenStrings.ToInteger(DatVal))
                                            Case MapDataType.Point
                                                Dim CurPnt As New Point3d

                                                SupExtPoint3d.SetByString(CurPnt, DatVal)
                                                ObjVal.Assign(CurPnt)
                                            Case MapDataType.Real
                                                ObjVal.Assign(DotNetSupp.GenStrings.ToDouble(DatVal))
                                        End Select
                                    End If
                                End If
                            End Using
                        Next

                        ObjTbl.AddRecord(DatRcd, EntOid)
                    End Using
                End Using

                EncRes = True
            Case "PS" 'Sets entity PropertySet value to any property name with the data.
                Dim PrcDct As New Autodesk.Aec.PropertyData.DatabaseServices.DictionaryPropertySetDefinitions(SupExtDatabase.ActDbs)

                If PrcDct.Has(TblNam, SupExtEditor.ActTrn) Then
                    Dim PrcOid As ObjectId = PrcDct.GetAt(TblNam)
                    Dim PrcLst As ObjectIdCollection = PropertyDataServices.GetPropertySets(CurEnt)

                    ' The set is attached only when the entity doesn't carry one of this
                    ' definition yet.
                    Dim HasSet As Boolean = False

                    ' The entity counts as having the set when any attached set refers to this
                    ' definition's id. Only then is attaching skipped, so each definition is
                    ' attached once.
                    For Each SetOid As ObjectId In PrcLst
                        If CType(SetOid.GetObject(OpenMode.ForRead), PropertySet).PropertySetDefinition = PrcOid Then HasSet = True
                    Next

                    If Not HasSet Then
                        PropertyDataServices.AddPropertySet(CurEnt, PrcOid)
                        ' The list is read again after attaching, so the loop below also sees the
                        ' new set.
                        PrcLst = PropertyDataServices.GetPropertySets(CurEnt)
                    End If

                    For Each CurOid As ObjectId In PrcLst
                        Dim CurSet As PropertySet = CurOid.GetObject(OpenMode.ForWrite)
                        Dim PsdOid As ObjectId = CurSet.PropertySetDefinition
                        Dim CurPsd As PropertySetDefinition = PsdOid.GetObject(OpenMode.ForWrite)

                        If DirectCast(CurPsd, Autodesk.Aec.DatabaseServices.DictionaryRecord).Name.ToUpper = TblNam.ToUpper Then
                            Dim CurSdx As PropertySetDataCollection = CurSet.PropertySetData

                            ' Data entries and definitions are paired by position. Only properties
                            ' named in the dictionary are written, converted by the property's
                            ' data type, and other types are not written.
                            For SdxCnt As Integer = 0 To CurSdx.Count - 1
                                Dim CurPdf As PropertyDefinition = CurPsd.Definitions(SdxCnt)

                                If DatDic.ContainsKey(CurPdf.Name) Then
                                    Dim CurSda As PropertySetData = CurSdx(SdxCnt)
                                    Dim CurDat As String = DatDic(CurPdf.Name)

                                    Select Case CurPdf.DataType
                                        Case PrpDataType.TrueFalse
                                            CurSda.SetData(DotNetSupp.GenStrings.ToBoolean(CurDat))
                                        Case PrpDataType.Integer
                                            CurSda.SetData(DotNetSupp.GenStrings.ToInteger(CurDat))
                                        Case PrpDataType.Real
                                            CurSda.SetData(DotNetSupp.GenStrings.ToDouble(CurDat))
                                        Case PrpDataType.Text
                                            CurSda.SetData(CurDat)
                                    End Select
                                End If
                            Next
                        End If
                    Next

                    EncRes = True
                End If
        End Select

        Return EncRes
    End Function

    ''' <summary>
    ''' Adds the class names of the given objects to the applies-to filter of the property set
    ''' definition named by the key. Only the name part of the key is used, so an XD or OD key acts
    ''' only when a definition with the same name exists. Without such a definition nothing changes.
    ''' </summary>
    Public Sub TableCheck(ByVal DatKey As String,
                          ByVal OidLst As List(Of ObjectId))
        Dim TypNam As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)
        Dim ActDbs As Database = SupExtDatabase.ActDbs
        Dim PrcDct As New Autodesk.Aec.PropertyData.DatabaseServices.DictionaryPropertySetDefinitions(ActDbs)

        If PrcDct.Has(TblNam, SupExtEditor.ActTrn) Then
            Dim PrcOid As ObjectId = PrcDct.GetAt(TblNam)
            Dim PrcDef As PropertySetDefinition = PrcOid.GetObject(OpenMode.ForWrite)
            Dim AppLst As StringCollection = PrcDef.AppliesToFilter

            For Each CurOid As ObjectId In OidLst
                ' ObjectClass.Name is the runtime class name, for example "AcDbPolyline" for a
                ' lightweight polyline. Names already in the filter are not added again.
                If Not AppLst.Contains(CurOid.ObjectClass.Name) Then
                    AppLst.Add(CurOid.ObjectClass.Name)
                End If
            Next

            PrcDef.SetAppliesToFilter(AppLst, False)
        End If
    End Sub

    ''' <summary>
    ''' Lists the keys of the stores that hold data. An invalid EntOid, such as ObjectId.Null, means
    ''' the whole drawing: XD when any entity carries XdaNam data, every object data table, and
    ''' every property set definition in use. A valid id lists only the stores present on that
    ''' entity. OD and PS names are upper-cased.
    ''' </summary>
    Public Function TableList(ByVal EntOid As ObjectId) As List(Of String)
        Dim TabLst As New List(Of String)
        Dim RegTbl As SymbolTable = SupExtDatabase.ActDbs.RegAppTableId.GetObject(OpenMode.ForRead)

        If RegTbl.Has(XdaNam) = True Then
            If Not EntOid.IsValid Then
                Dim TypLst As New List(Of TypedValue)

                TypLst.Add(New TypedValue(1001, XdaNam))

                Dim Filtre As New SelectionFilter(TypLst.ToArray)
                Dim ExtSet As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(
                    New SelectionFilter(TypLst.ToArray))

                If ExtSet.Value IsNot Nothing Then TabLst.Add("XD¦" & XdaNam.ToUpper)
            Else
                If CType(EntOid.GetObject(OpenMode.ForRead), Entity).GetXDataForApplication(XdaNam) IsNot Nothing Then TabLst.Add("XD¦" & XdaNam.ToUpper)
            End If
        End If

        Dim EdtApp As MapApplication = HostMapApplicationServices.Application

        ' Drawing-wide, every object data table is listed whether or not any entity uses it. For
        ' one entity, only tables in which it holds at least one record are listed.
        If Not EntOid.IsValid Then
            For Each TblNam As String In EdtApp.ActiveProject.ODTables.GetTableNames
                TabLst.Add("OD¦" & TblNam.ToUpper)
            Next
        Else
            For Each TblNam As String In EdtApp.ActiveProject.ODTables.GetTableNames
                Using ObjTbl As OdTable = EdtApp.ActiveProject.ODTables(TblNam)
                    Using ObjRcd As Records = ObjTbl.GetObjectTableRecords(0,
                                                                       EntOid,
                                                                       MapOpenMode.OpenForRead,
                                                                       True)
                        If ObjRcd.Count > 0 Then TabLst.Add("OD¦" & TblNam.ToUpper)
                    End Using
                End Using
            Next
        End If

        Dim CurDct As Dictionary(Of String, String)

        If Not EntOid.IsValid Then
            For Each TblNam As String In New Autodesk.Aec.PropertyData.DatabaseServices.DictionaryPropertySetDefinitions(SupExtDatabase.ActDbs).NamesInUse
                TabLst.Add("PS¦" & TblNam.ToUpper)
            Next
        Else
            Dim CurEnt As Entity = EntOid.GetObject(OpenMode.ForRead)

            ' Each property set attached to the entity adds the key of its definition.
            For Each CurOid As ObjectId In PropertyDataServices.GetPropertySets(CurEnt)
                CurDct = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

                Dim CurSet As PropertySet = CurOid.GetObject(OpenMode.ForRead)
                Dim PsdOid As ObjectId = CurSet.PropertySetDefinition
                Dim CurPsd As PropertySetDefinition = PsdOid.GetObject(OpenMode.ForRead)
                Dim SdxCol As PropertySetDataCollection = CurSet.PropertySetData

                For SdxCnt As Integer = 0 To SdxCol.Count - 1
                    Dim CurPdf As PropertyDefinition = CurPsd.Definitions(SdxCnt)
                    Dim CurPrp As String = SdxCol(SdxCnt).GetData.ToString

                    CurDct.Add(CurPdf.Name, CurPrp)
                Next

                TabLst.Add("PS¦" & DirectCast(CurPsd, Autodesk.Aec.DatabaseServices.DictionaryRecord).Name.ToUpper)
            Next
        End If

        Return TabLst
    End Function

    ''' <summary>
    ''' Removes data from one entity, or an entire table when EntOid is invalid. For one entity, XD
    ''' clears its extended data, OD removes its records, and PS erases every attached property set,
    ''' whatever its definition, while returning False. Drawing-wide, XD clears every entity and
    ''' purges the application name, OD removes the table, and PS erases the definition.
    ''' </summary>
    Public Function TableRemove(ByVal DatKey As String,
                                ByVal EntOid As ObjectId) As Boolean
        Dim RmvRes As Boolean = False
        Dim TypNam As String = DatKey.Substring(0, 2)
        Dim TblNam As String = DatKey.Substring(3)

        Select Case TypNam
            Case "XD"
                If EntOid.IsValid Then
                    Dim CurEnt As Entity = EntOid.GetObject(OpenMode.ForWrite)

                    ' A buffer holding only the 1001 application-name item replaces the entity's
                    ' data for that application with nothing.
                    CurEnt.XData = New ResultBuffer(New TypedValue(1001, XdaNam))
                    RmvRes = True
                Else
                    Dim RegTbl As SymbolTable = SupExtDatabase.ActDbs.RegAppTableId.GetObject(OpenMode.ForRead)

                    If RegTbl.Has(XdaNam) Then
                        Dim TypLst As New List(Of TypedValue)

                        TypLst.Add(New TypedValue(1001, XdaNam))

                        Dim Filtre As New SelectionFilter(TypLst.ToArray)
                        Dim ExtSet As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(
                            New SelectionFilter(TypLst.ToArray))

                        ' One buffer with only the application name is reused for every selected
                        ' entity, clearing each one's data for XdaNam.
                        If ExtSet.Value IsNot Nothing Then
                            Dim ExtBuf As New ResultBuffer

                            ExtBuf.Add(New TypedValue(1001, XdaNam))

                            Dim ObjIds() As ObjectId = ExtSet.Value.GetObjectIds

                            For ObjIdx As Integer = 0 To ObjIds.Length - 1
                                Dim ObjId As ObjectId = ObjIds(ObjIdx)
                                Dim CurEnt As Entity = ObjId.GetObject(OpenMode.ForWrite)

                                CurEnt.XData = ExtBuf
                            Next
                        End If

                        Dim PurLst As New ObjectIdCollection
                        Dim RegRcd As RegAppTableRecord = RegTbl(XdaNam).GetObject(OpenMode.ForWrite)

                        PurLst.Add(RegRcd.ObjectId)

                        ' Database.Purge removes from the collection every id that is still
                        ' referenced. Only ids left after it are erased, so the application name
                        ' stays registered while anything still uses it.
                        SupExtDatabase.ActDbs.Purge(PurLst)

                        If PurLst.Count > 0 Then
                            For Each PurOid As ObjectId In PurLst
                                PurOid.GetObject(OpenMode.ForWrite).Erase()
                            Next
                        End If

                        RmvRes = True
                    End If
                End If
            Case "OD"
                If EntOid.IsValid Then
                    Dim CurEnt As Entity = EntOid.GetObject(OpenMode.ForWrite)

                    Using CurTbl As OdTable = HostMapApplicationServices.Application.ActiveProject.ODTables(TblNam)
                        Using CurRcd As Records = CurTbl.GetObjectTableRecords(0,
                                                                            EntOid,
                                                                            MapOpenMode.OpenForWrite,
                                                                            True)
                            If CurRcd.Count > 0 Then
                                Dim RcdEnm As IEnumerator = CurRcd.GetEnumerator

                                While RcdEnm.MoveNext
                                    CurRcd.RemoveRecord()
                                End While

                                RmvRes = True
                            End If
                        End Using
                    End Using
                Else
                    Dim EdtApp As MapApplication = HostMapApplicationServices.Application

                    ' IsTableDefined guards RemoveTable, so a missing table returns False instead
                    ' of failing.
                    If EdtApp.ActiveProject.ODTables.IsTableDefined(TblNam) Then
                        EdtApp.ActiveProject.ODTables.RemoveTable(TblNam)
                        RmvRes = True
                    End If
                End If
            Case "PS"
                If EntOid.IsValid Then
                    Dim CurEnt As Entity = EntOid.GetObject(OpenMode.ForWrite)
                    Dim PrcLst As ObjectIdCollection = PropertyDataServices.GetPropertySets(CurEnt)

                    For Each CurOid As ObjectId In PrcLst
                        Dim CurSet As PropertySet = CurOid.GetObject(OpenMode.ForWrite)

                        CurSet.Erase()
                    Next

                    RmvRes = False
                Else
                    Dim PrcDct As New Autodesk.Aec.PropertyData.DatabaseServices.DictionaryPropertySetDefinitions(SupExtDatabase.ActDbs)

                    ' The definition is erased only when the dictionary holds that name in the
                    ' active transaction.
                    If PrcDct.Has(TblNam, SupExtEditor.ActTrn) Then
                        Dim PrcOid As ObjectId = PrcDct.GetAt(TblNam)
                        Dim CurPsd As PropertySetDefinition = PrcOid.GetObject(OpenMode.ForWrite)

                        CurPsd.Erase()

                        RmvRes = True
                    End If
                End If
        End Select

        Return RmvRes
    End Function

    ''' <summary>
    ''' Renames a table when both keys carry the same type code. XD is never renamed. OD and PS
    ''' rename only when the old name exists and the new name is free, and return True only then.
    ''' Mixed codes return False.
    ''' </summary>
    Public Function TableRename(ByVal OldKey As String,
                                ByVal NewKey As String) As Boolean
        Dim RenRes As Boolean = False
        Dim OldTyp As String = OldKey.Substring(0, 2)
        Dim OldNam As String = OldKey.Substring(3)
        Dim NewTyp As String = NewKey.Substring(0, 2)
        Dim NewNam As String = NewKey.Substring(3)

        If OldTyp.Equals(NewTyp) Then
            Select Case OldTyp
                Case "XD"
                    RenRes = False
                Case "OD"
                    Dim EdtApp As MapApplication = HostMapApplicationServices.Application
                    Dim RncTbs As Tables = EdtApp.ActiveProject.ODTables

                    If RncTbs.IsTableDefined(OldNam) Then
                        If Not RncTbs.IsTableDefined(NewNam) Then
                            EdtApp.ActiveProject.ODTables.RenameTable(OldNam, NewNam)
                            RenRes = True
                        End If
                    End If
                Case "PS"
                    Dim PrcDct As New Autodesk.Aec.PropertyData.DatabaseServices.DictionaryPropertySetDefinitions(SupExtDatabase.ActDbs)

                    If PrcDct.Has(OldNam, SupExtEditor.ActTrn) Then
                        If Not PrcDct.Has(NewNam, SupExtEditor.ActTrn) Then
                            Dim PrcOid As ObjectId = PrcDct.GetAt(OldNam)
                            Dim PsdDef As PropertySetDefinition = PrcOid.GetObject(OpenMode.ForWrite)

                            ' The rename goes through the definition dictionary within the active
                            ' transaction, with the definition already open for write.
                            PrcDct.Rename(OldNam, NewNam, SupExtEditor.ActTrn)
                            RenRes = True
                        End If
                    End If
            End Select
        End If

        Return RenRes
    End Function

    ''' <summary>
    ''' Despite its parameter name, this takes an entity id and returns the values of all its
    ''' property sets merged into one name-to-text dictionary. When two sets share a property name,
    ''' the first set read wins and later ones are ignored. Values come from GetAt(...).ToString by
    ''' property id.
    ''' </summary>
    Public Function PropEntityData(ByVal PrcOid As ObjectId) As Dictionary(Of String, String)
        Dim EntLst As New Dictionary(Of String, String)
        Dim CurLst As ObjectIdCollection = PropertyDataServices.GetPropertySets(PrcOid.GetObject(OpenMode.ForRead))

        For Each CurOid As ObjectId In CurLst
            Dim CurSet As PropertySet = CurOid.GetObject(OpenMode.ForRead)
            Dim PsdOid As ObjectId = CurSet.PropertySetDefinition
            Dim CurPsd As PropertySetDefinition = PsdOid.GetObject(OpenMode.ForRead)

            For Each CurPrc As PropertyDefinition In CurPsd.Definitions
                If Not EntLst.ContainsKey(CurPrc.Name) Then
                    Dim FldInt As Integer = CurSet.PropertyNameToId(CurPrc.Name)
                    Dim FldVal As String = CurSet.GetAt(FldInt).ToString

                    EntLst.Add(CurPrc.Name, FldVal)
                End If
            Next
        Next

        Return EntLst
    End Function

    ''' <summary>
    ''' Collects the keys of every property set definition attached to any of the given entities,
    ''' upper-cased. They are added through DotNetSupp.GenStrings.CheckAdd and the list is sorted
    ''' before it is returned.
    ''' </summary>
    Public Function PropDataTables(ByVal OidLst As List(Of ObjectId)) As List(Of String)
        Dim RtnLst As New List(Of String)

        For Each EntOid As ObjectId In OidLst
            Dim PrcLst As ObjectIdCollection = PropertyDataServices.GetPropertySets(EntOid.GetObject(OpenMode.ForRead))

            For Each PrcOid As ObjectId In PrcLst
                Dim PrcSet As PropertySet = PrcOid.GetObject(OpenMode.ForRead)
                Dim PsdOid As ObjectId = PrcSet.PropertySetDefinition
                Dim PsdDef As PropertySetDefinition = PsdOid.GetObject(OpenMode.ForRead)

                DotNetSupp.GenStrings.CheckAdd(RtnLst, "PS¦" & DirectCast(PsdDef, Autodesk.Aec.DatabaseServices.DictionaryRecord).Name.ToUpper)
            Next
        Next

        RtnLst.Sort()

        Return RtnLst
    End Function
End Module
