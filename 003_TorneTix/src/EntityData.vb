' Moves per-entity attribute data between three AutoCAD stores and ADO.NET tables or string
' dictionaries: extended data (XData) under one registered application, Map Object Data tables,
' and AEC property sets. Every public routine takes a key of the form "XD¦name", "OD¦name" or
' "PS¦name", splits it into a two-letter store type and a table name, and branches on the type.
' Tables identify entities by a "Handle" column holding the hexadecimal handle, so GetDataTable
' output can be edited and fed back to SetDataTable. CopyData chains TableList, TableCheck,
' GetDataDict and SetDataDict to copy every store from one entity to another. All routines read
' the shared ActDbs, ActEdt and ActTrn and open objects through ObjectId.GetObject, so they need
' an open transaction on the active drawing.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Aec.PropertyData
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports System.Collections.Specialized

Imports Autodesk.Gis.Map
Imports Autodesk.Gis.Map.ObjectData
Imports Autodesk.Gis.Map.Utilities

Imports DotNetSupp

Public Module EntityData

    ''' <summary>
    ''' Registered application name used for every XData read and write in this module. For the XD
    ''' type the name inside the key only labels tables in GetDataTable, while FieldList and
    ''' GetObjectIds filter by the key's own name instead.
    ''' </summary>
    Private XdaNam As String = "DSMW_XDATA"

    ''' <summary>
    ''' Builds a property-set key by uppercasing the name, for example "Parcels" becomes
    ''' "PS¦PARCELS". The first three characters are the type and separator that every other routine
    ''' strips with Substring(0, 2) and Substring(3).
    ''' </summary>
    Public Function DataTableKey(ByVal TblNam As String) As String

        Dim RetKey = ""
        Dim Active = True

        RetKey = "PS¦" & TblNam.ToUpper
        Return RetKey

    End Function

    ''' <summary>
    ''' Returns one DataTable for the store named by DatKey, with one row per entity in OidLst that
    ''' carries data and a leading "Handle" column. The table is named with the store type and table
    ''' name so that GetDataSet and SetDataTable can find it again. ExiOnl matters only for property
    ''' sets. A key shorter than three characters makes Substring(3) throw.
    ''' </summary>
    Public Function GetDataTable(ByVal DatKey As String, ByVal OidLst As List(Of ObjectId), Optional ByVal ExiOnl As Boolean = False) As DataTable

        Dim RetTbl As New DataTable

        ' Splits the key by position: for "OD¦ROADS", KeyTyp is "OD" and TblNam is "ROADS". The
        ' separator at index 2 is skipped and never checked.
        Dim KeyTyp = DatKey.Substring(0, 2)
        Dim TblNam = DatKey.Substring(3)

        Select Case KeyTyp

            Case "XD"   '| Extended Data Get

                Dim RegTbl As RegAppTable = ActDbs.RegAppTableId.GetObject(OpenMode.ForRead)
                ' If the application was never registered, no entity can carry its XData, and an
                ' empty unnamed table is returned.
                If RegTbl.Has(XdaNam) Then

                    ' Columns are not known in advance, so each entity's entries are scanned to
                    ' grow this table before its row is filled. Rows added earlier hold DBNull in
                    ' columns first seen on later entities.
                    Dim TmpTbl As New DataTable                         '| Temp Table to collect all Columns.
                    TmpTbl.Columns.Add("Handle", GetType(String))       '| Refers to entity handle in Model Space

                    For Each OutOid In OidLst                           '| For each Entity
                        Dim Ent As Entity = OutOid.GetObject(OpenMode.ForRead)
                        ' Entities with no XData for this application get no row at all, unlike
                        ' the property-set branch, which can add empty rows.
                        Dim XdaOut = Ent.GetXDataForApplication(XdaNam)
                        If XdaOut Is Nothing Then
                            Continue For
                        End If

                        ' The entries are copied into an array, so the result buffer can be
                        ' disposed right away while both passes below still read the values.
                        Dim XdaArg = XdaOut.AsArray
                        XdaOut.Dispose()
                        If XdaArg.Length > 0 Then

                            ' First pass adds columns. Only ASCII string entries are read. Each
                            ' entry holds "NAME¦value", so "WIDTH¦2.5" gives column WIDTH. All XD
                            ' columns are typed String here.
                            For Each TypVal As TypedValue In XdaArg     '| Analyze for new columns and add
                                Select Case TypVal.TypeCode
                                    Case CInt(DxfCode.ExtendedDataAsciiString)
                                        Dim Value As String = CType(TypVal.Value, String)
                                        Dim Marks = Value.IndexOf("¦")
                                        ' Marks must be greater than zero, so entries with no
                                        ' separator, or with the separator as their first
                                        ' character, are ignored in both passes.
                                        If Marks > 0 Then
                                            Dim ColNam = Value.Substring(0, Marks).ToUpper
                                            If Not TmpTbl.Columns.Contains(ColNam) Then
                                                TmpTbl.Columns.Add(ColNam, GetType(String))
                                            End If
                                        End If
                                End Select
                            Next

                            ' The row is created only after the column pass, so every name this
                            ' entity holds already exists as a column when the values are
                            ' assigned.
                            Dim NewRow = TmpTbl.Rows.Add()                      '| Add new Row to Table
                            ' The handle is stored as uppercase hexadecimal, for example handle
                            ' value 1234 becomes "4D2". SetDataTable and the Select filters
                            ' elsewhere match this exact text.
                            NewRow.Item("Handle") = OutOid.Handle.Value.ToString("X")

                            ' Second pass fills values. For "WIDTH¦2.5", Marks is 5, the column is
                            ' "WIDTH" and the value is "2.5". Text after the first separator is
                            ' kept whole, including any further separators.
                            For Each TypVal As TypedValue In XdaArg
                                Select Case TypVal.TypeCode     '| Parse and assign values to cells
                                    Case CInt(DxfCode.ExtendedDataAsciiString)
                                        Dim Value As String = CType(TypVal.Value, String)
                                        Dim Marks = Value.IndexOf("¦")
                                        If Marks > 0 Then
                                            Dim ColNam = Value.Substring(0, Marks)
                                            Dim ColVal = Value.Substring(Marks + 1)
                                            NewRow.Item(ColNam) = ColVal
                                        End If
                                End Select
                            Next

                        End If

                    Next

                    ' The collected all-String table is handed to FieldAnalyze, and the table that
                    ' comes back replaces RetTbl. Its name is then set again, as the next line
                    ' does.
                    RetTbl = FieldAnalyze(TmpTbl)           '| Analyze for optimized DataTable
                    RetTbl.TableName = KeyTyp & "¦" & TblNam      '| Restore Special Table Name
                    TmpTbl.Clear()                          '| Clear Temporary Table
                    TmpTbl = Nothing

                End If

            Case "OD"       '| Object Data Get

                RetTbl.Columns.Add("Handle", GetType(String))       '| Refers to entity handle in Model Space
                Dim App = HostMapApplicationServices.Application

                ' Columns come from the Map table schema in field order. Point3d and unknown
                ' fields become String columns, Integer32 becomes Integer, and Real becomes
                ' Double. A field type outside these five gets no column.
                Using OutTbl = App.ActiveProject.ODTables.Item(TblNam)
                    Dim FldDefs = OutTbl.FieldDefinitions

                    For SchDex = 0 To FldDefs.Count - 1     '| Create Columns per Schema

                        Dim FldDef = FldDefs.Item(SchDex)

                        Select Case FldDef.Type

                            Case Constants.DataType.Character
                                RetTbl.Columns.Add(FldDef.Name, GetType(String))

                            Case Constants.DataType.Integer32
                                RetTbl.Columns.Add(FldDef.Name, GetType(Integer))

                            Case Constants.DataType.Point3d
                                RetTbl.Columns.Add(FldDef.Name, GetType(String))

                            Case Constants.DataType.Real
                                RetTbl.Columns.Add(FldDef.Name, GetType(Double))

                            Case Constants.DataType.UnknownType
                                RetTbl.Columns.Add(FldDef.Name, GetType(String))

                        End Select

                    Next

                    For Each OutOid As ObjectId In OidLst                   '| For each Entity

                        ' Each entity's records in this Object Data table are fetched read-only.
                        ' An entity with no record gets no row.
                        Using Tbs As Records = OutTbl.GetObjectTableRecords(0, OutOid, Constants.OpenMode.OpenForRead, True)

                            If Tbs.Count > 0 Then

                                ' One row is made per entity even when it holds several records.
                                ' Each record writes into the same row, so the last record's
                                ' values remain.
                                Dim NewRow = RetTbl.Rows.Add()
                                NewRow.Item("Handle") = OutOid.Handle.Value.ToString("X")

                                For Each OutRec As Record In Tbs
                                    For FldDex = 0 To OutRec.Count - 1
                                        Dim Value As MapValue = OutRec.Item(FldDex)
                                        ' Record values and schema fields are paired by index,
                                        ' which relies on the records following the table's field
                                        ' order.
                                        Dim FldDef As FieldDefinition = FldDefs.Item(FldDex)
                                        Select Case Value.Type
                                            Case Constants.DataType.Character
                                                NewRow.Item(FldDef.Name) = Value.StrValue
                                            Case Constants.DataType.Integer32
                                                NewRow.Item(FldDef.Name) = Value.Int32Value
                                            Case Constants.DataType.Point3d
                                                ' Points are stored as text without parentheses, so
                                                ' a point that prints as "(10,20,0)" is stored as
                                                ' "10,20,0".
                                                NewRow.Item(FldDef.Name) = Value.Point.ToString.Replace("(", "").Replace(")", "")
                                            Case Constants.DataType.Real
                                                NewRow.Item(FldDef.Name) = Value.DoubleValue.ToString
                                        End Select
                                    Next
                                Next

                            End If

                        End Using

                    Next
                End Using

                RetTbl.TableName = KeyTyp & "¦" & TblNam        '| Restore Special Table Name

            Case "PS"       '| Property Set Get

                Dim TblCol As DataColumn                        '| Create Columns per Property

                ' The Handle column is marked "RO" in its caption. Each property column below gets
                ' "RO" or "RW" from the definition's read-only flag, and SetDataTable later copies
                ' captions into property descriptions.
                TblCol = RetTbl.Columns.Add("Handle", GetType(String))       '| Refers to entity handle in Model Space
                TblCol.Caption = "RO"

                ' Columns come from the named property set definition, whatever the entities
                ' carry. Text maps to String, Integer to Integer, Real to Double and TrueFalse to
                ' Boolean. Lists and any other type fall to String.
                Dim DicSet As New DictionaryPropertySetDefinitions(ActDbs)
                Dim DicOid = DicSet.GetAt(TblNam)
                Dim DefSet As PropertySetDefinition = DicOid.GetObject(OpenMode.ForRead)

                For Each PrpDef As PropertyDefinition In DefSet.Definitions

                    Select Case PrpDef.DataType
                        Case DataType.Text
                            TblCol = RetTbl.Columns.Add(PrpDef.Name, GetType(String))
                        Case DataType.Integer
                            TblCol = RetTbl.Columns.Add(PrpDef.Name, GetType(Integer))
                        Case DataType.Real
                            TblCol = RetTbl.Columns.Add(PrpDef.Name, GetType(Double))
                        Case DataType.TrueFalse
                            TblCol = RetTbl.Columns.Add(PrpDef.Name, GetType(Boolean))
                        Case Else
                            TblCol = RetTbl.Columns.Add(PrpDef.Name, GetType(String))
                    End Select

                    If TblCol IsNot Nothing Then
                        TblCol.Caption = IIf(PrpDef.IsReadOnly, "RO", "RW")
                    End If

                Next

                ' When no entity list is given, the Handle column is removed below, and the result
                ' is a schema-only table that has just the property columns.
                If OidLst IsNot Nothing Then
                    For Each OutOid As ObjectId In OidLst               '| For each Entity

                        Dim OutEnt As Entity = OutOid.GetObject(OpenMode.ForRead)
                        Dim OutSet As ObjectIdCollection = PropertyDataServices.GetPropertySets(OutEnt)
                        ' With ExiOnl True, an entity is skipped only when it has no property sets
                        ' of any definition. An entity carrying only other sets still gets a row,
                        ' with DBNull in every property column.
                        Dim IsOk = CBool(IIf(ExiOnl, OutSet.Count > 0, True))
                        If IsOk Then

                            Dim NewRow = RetTbl.Rows.Add()
                            NewRow.Item("Handle") = OutOid.Handle.Value.ToString("X")

                            For Each EnSOid As ObjectId In OutSet
                                Dim ReSet As PropertySet = EnSOid.GetObject(OpenMode.ForRead)
                                Dim PrpOid As ObjectId = ReSet.PropertySetDefinition
                                Dim EnsDef As PropertySetDefinition = PrpOid.GetObject(OpenMode.ForRead)
                                ' Only the attached set whose definition name equals TblNam,
                                ' compared after uppercasing both names, fills the row. Other sets
                                ' on the entity are passed over.
                                If EnsDef.Name.ToUpper.Equals(TblNam.ToUpper) Then
                                    For Each PrpDef As PropertyDefinition In EnsDef.Definitions
                                        If RetTbl.Columns.Contains(PrpDef.Name) Then

                                            ' Values are read by property name rather than by
                                            ' position, and each is turned to text before being
                                            ' converted back according to the definition's data
                                            ' type.
                                            Dim PrpDex = ReSet.PropertyNameToId(PrpDef.Name)
                                            Dim PrpVal As String = ReSet.GetAt(PrpDex).ToString

                                            Select Case PrpDef.DataType

                                                Case DataType.Real
                                                    NewRow.Item(PrpDef.Name) = ToDouble(PrpVal)

                                                Case DataType.Integer
                                                    NewRow.Item(PrpDef.Name) = GenStrings.ToInteger(PrpVal)

                                                Case DataType.List
                                                    NewRow.Item(PrpDef.Name) = PrpVal

                                                Case DataType.Text
                                                    If Not IsDBNull(PrpVal) Then
                                                        NewRow.Item(PrpDef.Name) = PrpVal
                                                    Else
                                                        NewRow.Item(PrpDef.Name) = ""
                                                    End If

                                            End Select
                                        End If
                                    Next
                                End If
                            Next

                        End If

                    Next
                Else
                    RetTbl.Columns.Remove("Handle")
                End If

                ' The table name is rebuilt from TblNam as passed, not uppercased, so its case
                ' follows the caller's key.
                RetTbl.TableName = "PS¦" & TblNam

        End Select

        Return RetTbl

    End Function

    ''' <summary>
    ''' Writes a DataTable back into the store named by DatKey and returns True once the matching
    ''' branch finishes. Rows are matched to entities through their "Handle" text, so a table
    ''' without that column writes nothing and returns False. An unknown key type also leaves the
    ''' result False.
    ''' </summary>
    Public Function SetDataTable(ByVal DatKey As String, ByVal DatTbl As DataTable) As Boolean

        SetDataTable = False

        If DatTbl.Columns.Contains("Handle") Then       '| Without Handle, can't set for Table.

            Dim KeyTyp = DatKey.Substring(0, 2)
            Dim TblNam = DatKey.Substring(3)
            Dim EntLst As New List(Of ObjectId)

            ' Every row's handle is turned into an ObjectId first. The branches then loop over
            ' these ids and find each entity's row again by handle.
            For Each TblRow As DataRow In DatTbl.Rows       '| Create List of Oid from Table
                Dim Handle As String = TblRow.Item("Handle") '| with assumption all Entities exists
                Dim EnsOid = ObjMix2Oid(Handle)             '| in Model Space, using Handle as
                EntLst.Add(EnsOid)                          '| the unique reference.
            Next

            Select Case KeyTyp

                Case "XD"       '| Set Extended Data Table.

                    For Each EnsOid As ObjectId In EntLst               '| Process Entities
                        Dim Handle = EnsOid.Handle.Value.ToString("X")  '| From Handle
                        ' Each entity's existing XData dictionary is read first, and the row's
                        ' columns are merged into it. Names that are not table columns keep their
                        ' stored values.
                        Dim Ent As Entity = EnsOid.GetObject(OpenMode.ForWrite)
                        Dim Dic = SupExtEntity.GetExtended(Ent, XdaNam)
                        ' The filter matches the uppercase hexadecimal handle text. A handle that
                        ' appears in zero rows or in more than one row writes no values, but the
                        ' dictionary is still written back unchanged.
                        Dim Rows = DatTbl.Select("Handle = '" & Handle & "'")
                        If Rows.Length = 1 Then
                            For Each ColAcc As DataColumn In DatTbl.Columns    '| Process Columns
                                If Not ColAcc.ColumnName.Equals("Handle") Then
                                    Dim ColNam = ColAcc.ColumnName
                                    ' DBNull cells are written as empty strings, so clearing a
                                    ' cell in the table empties the entry rather than removing it.
                                    Dim ColVal = ""
                                    If Not IsDBNull(Rows(0).Item(ColNam)) Then
                                        ColVal = Rows(0).Item(ColNam)
                                    End If
                                    If Not Dic.ContainsKey(ColNam) Then
                                        Dic.Add(ColNam, ColVal)
                                    Else
                                        Dic.Item(ColNam) = ColVal
                                    End If
                                End If
                            Next
                        End If
                        SupExtEntity.SetExtended(Ent, Dic, XdaNam)
                    Next

                    SetDataTable = True 'Finished with setting Extended Data Table.

                Case "OD"           '| Set Object Data Table

                    Dim FldPos As Integer = 0
                    Dim App = HostMapApplicationServices.Application
                    ' A schema is built from the table columns: Boolean and Integer become
                    ' Integer32, Double becomes Real, and String and every other type become
                    ' Character. Handle is skipped, and fields are placed in column order.
                    Dim FldDefs = App.ActiveProject.MapUtility.NewODFieldDefinitions

                    For Each ColAcc As DataColumn In DatTbl.Columns     '| Process Columns
                        If Not ColAcc.ColumnName.Equals("Handle") Then '| Create Schema (ODFieldDefinitions)
                            Dim FldDef As FieldDefinition = Nothing 'Convert to Proper Type
                            Select Case ColAcc.DataType.Name
                                Case "Boolean"
                                    FldDef = FieldDefinition.Create(ColAcc.ColumnName, "", Constants.DataType.Integer32)
                                Case "Double"
                                    FldDef = FieldDefinition.Create(ColAcc.ColumnName, "", Constants.DataType.Real)
                                Case "Integer", "Int32"
                                    FldDef = FieldDefinition.Create(ColAcc.ColumnName, "", Constants.DataType.Integer32)
                                Case "String"
                                    FldDef = FieldDefinition.Create(ColAcc.ColumnName, "", Constants.DataType.Character)
                                Case Else
                                    FldDef = FieldDefinition.Create(ColAcc.ColumnName, "", Constants.DataType.Character)
                            End Select
                            FldDefs.AddColumn(FldDef, FldPos)
                            FldPos += 1
                        End If
                    Next

                    ' This schema is used only when the table does not exist yet. An existing
                    ' Object Data table keeps its own fields, and values are then matched to those
                    ' field names.
                    If Not App.ActiveProject.ODTables.IsTableDefined(TblNam) Then App.ActiveProject.ODTables.Add(TblNam, FldDefs, "Created by AlreMex C3DTools Convert", False)   'doctable=false

                    Using OdTbl = App.ActiveProject.ODTables.Item(TblNam)
                        For Each OutOid As ObjectId In EntLst               '| Process Entities
                            ' Only entities that have no record in this table receive one.
                            ' Entities that already hold a record are left unchanged by this
                            ' routine.
                            Using ObjTbl = OdTbl.GetObjectTableRecords(0, OutOid, Constants.OpenMode.OpenForWrite, True)
                                If ObjTbl.Count = 0 Then    '| Check if ID is present in table; if not add record
                                    Dim Rec = ObjectData.Record.Create()                       '| Create a record suitable for adding.
                                    ' InitRecord gives every field its empty default, so fields
                                    ' whose cell is missing or DBNull keep that default.
                                    OdTbl.InitRecord(Rec)                           '| Initialize record with no-data
                                    Dim TblDefs = OdTbl.FieldDefinitions            '| get the field definitions of this table
                                    For FldDex = 0 To Rec.Count - 1                 '| Process fields per Entity
                                        Dim Value As MapValue = Rec.Item(FldDex)    '| Get the Value of the field
                                        Using FldDef As FieldDefinition = TblDefs.Item(FldDex)
                                            Dim OutHnd = OutOid.Handle.Value.ToString("X")
                                            Dim Rows = DatTbl.Select("Handle = '" & OutHnd & "'")
                                            ' Each field's value comes from the cell under the
                                            ' same column name. The cell is converted to String
                                            ' and parsed according to the field's Map type, with
                                            ' points read from text through SetByString.
                                            If Rows.Length = 1 AndAlso Not IsDBNull(Rows(0).Item(FldDef.Name)) Then
                                                Dim ColVal = CType(Rows(0).Item(FldDef.Name), String)
                                                Select Case Value.Type
                                                    Case Constants.DataType.Character
                                                        Value.Assign(ColVal)
                                                    Case Constants.DataType.Integer32
                                                        Value.Assign(GenStrings.ToInteger(ColVal))
                                                    Case Constants.DataType.Point3d
                                                        Dim OutPnt As New Point3d
                                                        SetByString(OutPnt, ColVal)
                                                        Value.Assign(OutPnt)
                                                    Case Constants.DataType.Real
                                                        Value.Assign(ToDouble(ColVal))
                                                End Select
                                            End If
                                        End Using
                                    Next
                                    ' The record is attached only after all fields are assigned,
                                    ' so each new record is written once with its full values.
                                    OdTbl.AddRecord(Rec, OutOid)
                                End If
                            End Using
                        Next
                    End Using

                    SetDataTable = True 'Finished with setting Table.

                Case "PS"           '| Set Property Set Table

                    ' The applies-to filter lists each distinct object class name among the
                    ' entities, so the new definition can be attached to every one of them.
                    Dim PrpSet As New StringCollection
                    For Each OutOid In EntLst           '| Setup for possible new Property Set
                        If Not PrpSet.Contains(OutOid.ObjectClass.Name) Then
                            PrpSet.Add(OutOid.ObjectClass.Name)
                        End If
                    Next

                    Dim PrpDef As New PropertySetDefinition
                    PrpDef.SetToStandard(ActDbs)
                    PrpDef.SubSetDatabaseDefaults(ActDbs)
                    PrpDef.Description = "Created by AlreMex C3DTools"
                    ' The definition is filled in memory first. It is added to the database only
                    ' below, and only when no definition of that name exists yet.
                    PrpDef.SetAppliesToFilter(PrpSet, False)

                    For Each TblCol As DataColumn In DatTbl.Columns
                        If Not TblCol.ColumnName.Equals("Handle") Then
                            Dim FldDef As PropertyDefinition = New PropertyDefinition()
                            FldDef.SetToStandard(ActDbs)
                            FldDef.SubSetDatabaseDefaults(ActDbs)
                            FldDef.Name = TblCol.ColumnName
                            ' Column captions become property descriptions. A table read through
                            ' GetDataTable carries "RO" or "RW" here.
                            FldDef.Description = TblCol.Caption
                            ' Column types map the same way as for Object Data: Boolean to
                            ' TrueFalse, Double to Real, Integer or Int32 to Integer, and anything
                            ' else to Text.
                            Select Case TblCol.DataType.Name
                                Case "Boolean"
                                    FldDef.DataType = DataType.TrueFalse
                                Case "Double"
                                    FldDef.DataType = DataType.Real
                                Case "Integer", "Int32"
                                    FldDef.DataType = DataType.Integer
                                Case "String"
                                    FldDef.DataType = DataType.Text
                                Case Else
                                    FldDef.DataType = DataType.Text
                            End Select
                            PrpDef.Definitions.Add(FldDef)
                        End If
                    Next

                    Dim DicSet As New DictionaryPropertySetDefinitions(ActDbs)
                    ' When a definition with this name already exists, this whole block is
                    ' skipped. No property set is attached and no value is written, yet the
                    ' routine still returns True below.
                    If Not DicSet.Has(TblNam, ActTrn) Then      '| Property Set Create new Schema.
                        DicSet.AddNewRecord(TblNam, PrpDef)
                        ' The new definition is registered with the active transaction right after
                        ' it enters the dictionary, so it is committed together with the property
                        ' sets attached below.
                        ActTrn.AddNewlyCreatedDBObject(PrpDef, True)
                        For Each OutOid As ObjectId In EntLst           '| Process Entities
                            Dim Ent As Entity = ActTrn.GetObject(OutOid, OpenMode.ForWrite)
                            PropertyDataServices.AddPropertySet(Ent, PrpDef.Id)
                            Dim PrpSets As ObjectIdCollection = PropertyDataServices.GetPropertySets(Ent)
                            ' After attaching, all of the entity's sets are scanned, and only the
                            ' one whose definition name equals TblNam exactly, with case counted,
                            ' is filled.
                            For Each SetOid As ObjectId In PrpSets
                                Dim ReSet As PropertySet = SetOid.GetObject(OpenMode.ForWrite)
                                Dim DefOid As ObjectId = ReSet.PropertySetDefinition
                                Dim DefSet As PropertySetDefinition = DefOid.GetObject(OpenMode.ForWrite)
                                If DefSet.Name = TblNam Then
                                    Dim PrpCol As PropertySetDataCollection = ReSet.PropertySetData
                                    ' Data cells and property definitions are paired by index,
                                    ' which relies on both collections keeping the same order.
                                    For PrpDex As Integer = 0 To PrpCol.Count - 1
                                        Dim FldDef = DefSet.Definitions.Item(PrpDex)
                                        Dim Handle As String = OutOid.Handle.Value.ToString("X")
                                        Dim Rows = DatTbl.Select("Handle = '" & Handle & "'")
                                        If Rows.Length = 1 Then
                                            Dim CelVal = PrpCol.Item(PrpDex) 'Connects with cell.
                                            If Not IsDBNull(Rows(0).Item(FldDef.Name)) Then
                                                Dim ColVal As String = Rows(0).Item(FldDef.Name)
                                                Select Case FldDef.DataType
                                                    Case DataType.TrueFalse
                                                        CelVal.SetData(ToBoolean(ColVal))
                                                    Case DataType.Integer
                                                        CelVal.SetData(GenStrings.ToInteger(ColVal))
                                                    Case DataType.Real
                                                        CelVal.SetData(ToDouble(ColVal))
                                                    Case DataType.Text
                                                        CelVal.SetData(ColVal)
                                                End Select
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        Next
                    End If

                    SetDataTable = True 'Finished with setting Propery Set Table.
            End Select

        End If      '| End of Given Table Data Process.

    End Function

    ''' <summary>
    ''' Copies every data store found on the source entity to the target entity, one key at a time.
    ''' It returns True whenever the loop finishes; failures inside the helpers are not turned into
    ''' False.
    ''' </summary>
    Public Function CopyData(ByVal SrcOid As ObjectId, ByVal TarOid As ObjectId) As Boolean

        Dim RetOk = False

        ' TableList is called with a valid id, so it lists only the XD, OD and PS keys that
        ' actually hold data on the source entity.
        Dim LstTbl = TableList(SrcOid)  '| Get list of Data Tables contained on Source Entity.

        For Each DatKey As String In LstTbl                                         '| Check each Params on Target Entity.

            Dim OidLst As New List(Of ObjectId) From {SrcOid, TarOid}
            ' TableCheck looks only at the name part of the key. When a property set definition
            ' has that name, the classes of both entities are added to its applies-to filter
            ' before data is copied.
            TableCheck(DatKey, OidLst)                                              '| Check Tables for Item

            ' The data passes through a name-to-text dictionary, so values are converted to
            ' strings and parsed again for the target's field types.
            Dim DatDic = GetDataDict(SrcOid, DatKey)                                '| Get Data from source Entity

            SetDataDict(TarOid, DatKey, DatDic)                                     '| Set Data to target entity.

        Next

        RetOk = True

        Return RetOk

    End Function

    ''' <summary>
    ''' Adds a field named ColNam to the store named by DatKey. ColTyp is matched against "Double",
    ''' "Integer" and "String". For XData the field goes only onto the entities in OidLst, and with
    ''' no list nothing changes; for OD and PS it is added to the shared schema.
    ''' </summary>
    Public Sub FieldAdd(ByVal DatKey As String, ByVal ColNam As String,
                        ByVal ColTyp As String, ByVal ColDes As String,
                        Optional ByVal OidLst As List(Of ObjectId) = Nothing)

        Dim KeyTyp = DatKey.Substring(0, 2)
        Dim TblNam = DatKey.Substring(3)

        Select Case KeyTyp

            Case "XD"               '| Extended Data Type
                If OidLst IsNot Nothing Then
                    For Each OutOid In OidLst
                        Dim OutEnt As Entity = OutOid.GetObject(OpenMode.ForWrite)
                        Dim OutDic = SupExtEntity.GetExtended(OutEnt, XdaNam)    '| Get Dictionary from Ent 
                        If Not OutDic.ContainsKey(ColNam) Then      '| Check if Key is present
                            ' A new XData field starts as an empty string. Entities that already
                            ' have the name are left untouched and are not rewritten.
                            OutDic.Add(ColNam, "")                  '| Add new Param to Dic
                            SupExtEntity.SetExtended(OutEnt, OutDic, XdaNam)     '| Set Param values to Ent
                        End If
                    Next
                End If

            Case "OD"               '| Object Data Type

                Dim FldDef As FieldDefinition = Nothing
                Dim ColIdx As Integer = 0
                Dim DowTbl As Boolean = False

                Dim App = HostMapApplicationServices.Application
                Using OutTbl = App.ActiveProject.ODTables.Item(TblNam)
                    Dim FldDefs = OutTbl.FieldDefinitions
                    ' GetColumnIndex gives -1 when the name is absent, and only then is a field
                    ' appended at the end, at index Count.
                    ColIdx = FldDefs.GetColumnIndex(ColNam)
                    If ColIdx = -1 Then   '| Add new Field to Schema
                        FldDef = Nothing 'Convert to Proper Type
                        Select Case ColTyp
                            Case "Double"
                                FldDef = FieldDefinition.Create(ColNam, ColDes, Constants.DataType.Real)
                            Case "Integer"
                                FldDef = FieldDefinition.Create(ColNam, ColDes, Constants.DataType.Integer32)
                            Case "String"
                                FldDef = FieldDefinition.Create(ColNam, ColDes, Constants.DataType.Character)
                        End Select
                        FldDefs.AddColumn(FldDef, FldDefs.Count)
                    End If
                    ' The edited field definitions are written back through UpdateTable, which
                    ' runs whether or not a field was appended.
                    App.ActiveProject.ODTables.UpdateTable(TblNam, FldDefs)
                End Using


            Case "PS"               '| Property Set type

                Dim DicSet As New DictionaryPropertySetDefinitions(ActDbs)
                Dim DicOid = DicSet.GetAt(TblNam)
                Dim DefSet As PropertySetDefinition = DicOid.GetObject(OpenMode.ForRead)

                ' IndexOf returns -1 when no property of this name exists. Only then is the
                ' definition opened for writing and the new property added.
                If DefSet.Definitions.IndexOf(ColNam) = -1 Then '| Add new Field to Definition

                    DefSet.UpgradeOpen()    '| Change record to Write Mode

                    Using FldDef As PropertyDefinition = New PropertyDefinition()
                        FldDef.SetToStandard(ActDbs)
                        FldDef.SubSetDatabaseDefaults(ActDbs)
                        FldDef.Name = ColNam
                        FldDef.Description = ColDes
                        Select Case ColTyp
                            Case "Double"
                                FldDef.DataType = DataType.Real
                            Case "Integer"
                                FldDef.DataType = DataType.Integer
                            Case "String"
                                FldDef.DataType = DataType.Text
                        End Select
                        ' New properties are made visible and writable, so GetDataTable gives them
                        ' an "RW" caption.
                        FldDef.IsVisible = True
                        FldDef.IsReadOnly = False
                        DefSet.Definitions.Add(FldDef)
                    End Using

                End If

        End Select

    End Sub

    ''' <summary>
    ''' Removes field ColNam from the store named by DatKey. XData entries are removed only on the
    ''' entities in OidLst; Object Data and property set fields are removed from the shared schema,
    ''' which affects every entity using it.
    ''' </summary>
    Public Sub FieldDelete(ByVal DatKey As String, ByVal ColNam As String,
                           Optional ByVal OidLst As List(Of ObjectId) = Nothing)

        Dim KeyTyp = DatKey.Substring(0, 2)
        Dim TblNam = DatKey.Substring(3)

        Select Case KeyTyp

            Case "XD"       '| Extended Data Type
                If OidLst IsNot Nothing Then
                    For Each OutOid In OidLst
                        Dim OutEnt As Entity = OutOid.GetObject(OpenMode.ForWrite)
                        Dim OutDic = SupExtEntity.GetExtended(OutEnt, XdaNam)    '| Get Dictionary from Ent 
                        ' The entity's XData is rewritten only when the name was present, so
                        ' entities without it are not modified.
                        If OutDic.ContainsKey(ColNam) Then          '| Check if Key is present
                            OutDic.Remove(ColNam)                   '| Remove made Param from Dic
                            SupExtEntity.SetExtended(OutEnt, OutDic, XdaNam)     '| Set Param values to Ent
                        End If
                    Next
                End If

            Case "OD"       '| Object Data Type

                Dim App = HostMapApplicationServices.Application
                Using OutTbl = App.ActiveProject.ODTables.Item(TblNam)
                    Dim FldDefs = OutTbl.FieldDefinitions
                    Dim ColIdx = FldDefs.GetColumnIndex(ColNam)
                    FldDefs.RemoveColumn(ColIdx)
                    ' The table is updated with the reduced field list, so every record in this
                    ' table loses the field.
                    App.ActiveProject.ODTables.UpdateTable(TblNam, FldDefs)
                End Using

            Case "PS"       '| Property Set type

                Dim DicSet As New DictionaryPropertySetDefinitions(ActDbs)
                Dim DicOid = DicSet.GetAt(TblNam)
                Dim DefSet As PropertySetDefinition = DicOid.GetObject(OpenMode.ForRead)

                ' The definition is upgraded to write mode only when the property exists, so a
                ' missing name leaves it opened read-only and unchanged.
                If DefSet.Definitions.IndexOf(ColNam) <> -1 Then '| Delete Field from Definition
                    DefSet.UpgradeOpen()    '| Change record to Write Mode
                    DefSet.RemoveField(ColNam)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Builds empty DataColumn objects that describe the fields of a store without reading any row
    ''' values, for example to create XData templates in Initialize.
    ''' </summary>
    Public Function FieldList(ByVal DatKey As String) As List(Of DataColumn)
        '| Return List of Fields for existing Database Table

        Dim Collector As New List(Of DataColumn)

        Dim KeyTyp = DatKey.Substring(0, 2)
        Dim TblNam = DatKey.Substring(3)

        Select Case KeyTyp

            ' Here the key's name is itself the application name used in the filter, so "XD¦ABC"
            ' scans entities that carry XData registered as "ABC".
            Case "XD"                                   '| Extended Data Type
                '| Select All Entities with Extended Data Tagged
                Dim FldNams As New List(Of String)      '| Collector for Field Names
                Dim FltArg As New List(Of TypedValue)   '| Create Argument Array
                FltArg.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, TblNam))
                Dim FltDat As New SelectionFilter(FltArg.ToArray)
                ' SelectAll returns a result with a null Value when no entity matches, and then
                ' the list stays empty.
                Dim SelRes As PromptSelectionResult = ActEdt.SelectAll(FltDat)
                If SelRes.Value IsNot Nothing Then
                    For Each EntOid In SelRes.Value.GetObjectIds            '| Scan all Entities
                        Dim FltEnt As Entity = EntOid.GetObject(OpenMode.ForRead)
                        ' The selection filter admits only entities with XData for this
                        ' application, so the lookup below has data to convert to an array.
                        Dim XdaArg = FltEnt.GetXDataForApplication(TblNam).AsArray
                        If XdaArg.Length > 0 Then
                            For Each TypVal As TypedValue In XdaArg             '| Analyze for new columns and add
                                Select Case TypVal.TypeCode
                                    Case CInt(DxfCode.ExtendedDataAsciiString)
                                        Dim Value As String = CType(TypVal.Value, String)
                                        Dim Marks = Value.IndexOf("¦")
                                        ' Names are taken from entries shaped "NAME¦value" with
                                        ' the separator after the first character. The first
                                        ' spelling seen is kept, and duplicates are checked with
                                        ' case counted.
                                        If Marks > 0 Then
                                            Dim ColNam = Value.Substring(0, Marks)
                                            If Not FldNams.Contains(ColNam) Then
                                                Collector.Add(New DataColumn(ColNam, GetType(String)))
                                                FldNams.Add(ColNam)
                                            End If
                                        End If
                                End Select
                            Next
                        End If
                    Next
                End If

            ' Object Data columns use the same type mapping as GetDataTable, read from the table
            ' schema in field order.
            Case "OD"       '| Object Data Type

                Dim App = HostMapApplicationServices.Application
                Using OutTbl = App.ActiveProject.ODTables.Item(TblNam)
                    Dim FldDefs = OutTbl.FieldDefinitions
                    For SchDex = 0 To FldDefs.Count - 1         '| Create Columns per Schema
                        Dim FldDef = FldDefs.Item(SchDex)
                        Select Case FldDef.Type
                            Case Constants.DataType.Character
                                Collector.Add(New DataColumn(FldDef.Name, GetType(String)))
                            Case Constants.DataType.Integer32
                                Collector.Add(New DataColumn(FldDef.Name, GetType(Integer)))
                            Case Constants.DataType.Point3d
                                Collector.Add(New DataColumn(FldDef.Name, GetType(String)))
                            Case Constants.DataType.Real
                                Collector.Add(New DataColumn(FldDef.Name, GetType(Double)))
                            Case Constants.DataType.UnknownType
                                Collector.Add(New DataColumn(FldDef.Name, GetType(String)))
                        End Select
                    Next
                End Using

            Case "PS"       '| Property Set Type

                Dim DicSet As New DictionaryPropertySetDefinitions(ActDbs)
                Dim DicOid = DicSet.GetAt(TblNam)
                Dim DefSet As PropertySetDefinition = DicOid.GetObject(OpenMode.ForRead)
                ' Only TrueFalse, Integer and Text are matched by type. Every other property type,
                ' Real included, yields a String column.
                For Each PrpDef As PropertyDefinition In DefSet.Definitions
                    Select Case PrpDef.DataType
                        Case DataType.TrueFalse
                            Collector.Add(New DataColumn(PrpDef.Name, GetType(Boolean)))
                        Case DataType.Integer
                            Collector.Add(New DataColumn(PrpDef.Name, GetType(Integer)))
                        Case DataType.Text
                            Collector.Add(New DataColumn(PrpDef.Name, GetType(String)))
                        Case Else
                            Collector.Add(New DataColumn(PrpDef.Name, GetType(String)))
                    End Select
                Next

        End Select

        Return Collector

    End Function

    ''' <summary>
    ''' Renames field OldNam to NewNam in the store named by DatKey. XData is renamed only on the
    ''' entities in OidLst; Object Data and property set renames change the shared schema.
    ''' </summary>
    Public Sub FieldRename(
        ByVal DatKey As String, ByVal OldNam As String, ByVal NewNam As String,
        Optional ByVal OidLst As List(Of ObjectId) = Nothing)

        Dim KeyTyp = DatKey.Substring(0, 2)
        Dim TblNam = DatKey.Substring(3)

        Select Case KeyTyp

            Case "XD"       '| Extended Data Type
                If OidLst IsNot Nothing Then
                    For Each OutOid In OidLst
                        Dim OutEnt As Entity = OutOid.GetObject(OpenMode.ForWrite)
                        Dim OutDic = SupExtEntity.GetExtended(OutEnt, XdaNam)    '| Get Dictionary from Ent 
                        If OutDic.ContainsKey(OldNam) Then          '| Check if Key is present
                            ' The dictionary rename is done by SupExtDictionary.Rename, and the
                            ' result is written back to the entity only when the old name was
                            ' present.
                            SupExtDictionary.Rename(OutDic, OldNam, NewNam)
                            SupExtEntity.SetExtended(OutEnt, OutDic, XdaNam)     '| Set Param values to Ent
                        End If
                    Next
                End If

            Case "OD"       '| Object Data Type

                Dim App = HostMapApplicationServices.Application
                Using OutTbl = App.ActiveProject.ODTables.Item(TblNam)
                    Dim FldDefs = OutTbl.FieldDefinitions
                    ' The field is fetched by its current index, renamed, and put back at the same
                    ' index before the table is updated, so field order and position are kept.
                    Dim ColIdx = FldDefs.GetColumnIndex(OldNam)
                    Dim FldDef = FldDefs.Item(ColIdx)
                    FldDef.Name = NewNam
                    FldDefs.SetColumn(FldDef, ColIdx)
                    App.ActiveProject.ODTables.UpdateTable(TblNam, FldDefs)
                End Using

            Case "PS"       '| Property Set type

                Dim DicSet As New DictionaryPropertySetDefinitions(ActDbs)
                Dim DicOid = DicSet.GetAt(TblNam)
                Dim DefSet As PropertySetDefinition = DicOid.GetObject(OpenMode.ForRead)

                ' A missing old name gives -1 and nothing is changed.
                Dim ColIdx = DefSet.Definitions.IndexOf(OldNam)
                If ColIdx >= 0 Then '| Rename Field on Definition
                    Dim FldDef = DefSet.Definitions.Item(ColIdx)
                    DefSet.UpgradeOpen()    '| Change record to Write Mode
                    ' The definition is upgraded to write mode before the name changes, so the
                    ' rename is recorded on the definition the property belongs to.
                    FldDef.Name = NewNam
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Reads one entity's values for the store named by DatKey into a name-to-text dictionary.
    ''' SetDataDict takes the same shape to write values, and CopyData joins the two.
    ''' </summary>
    Public Function GetDataDict(ByVal EntOid As ObjectId, ByVal DatKey As String) As Dictionary(Of String, String)

        ' Lookups ignore case, so "Width" and "WIDTH" address the same entry. The XD branch
        ' replaces this dictionary with the one returned by SupExtEntity.GetExtended.
        Dim OutDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim OutEnt As Entity = EntOid.GetObject(OpenMode.ForRead)

        Dim KeyTyp = DatKey.Substring(0, 2)
        Dim TblNam = DatKey.Substring(3)

        Select Case KeyTyp

            Case "XD"       '| Extended Data Type

                OutDic = SupExtEntity.GetExtended(OutEnt, XdaNam)    '| Get Dictionary from Ent.

            Case "OD"       '| Object Data Type

                Dim App = HostMapApplicationServices.Application
                Using OutTbl = App.ActiveProject.ODTables.Item(TblNam)
                    ' If the entity has no record in this table, the dictionary comes back empty.
                    Using OutRecPack = OutTbl.GetObjectTableRecords(0, EntOid, Constants.OpenMode.OpenForRead, True)
                        If OutRecPack.Count > 0 Then
                            Dim FldDefs As FieldDefinitions = OutTbl.FieldDefinitions
                            For Each OutRec As Record In OutRecPack
                                ' Record values and schema fields are paired by index. Integers
                                ' and reals are turned to text with ToString, and points through
                                ' ToStringXYZ.
                                For SchDex = 0 To OutRec.Count - 1
                                    Dim RetVal = ""
                                    Dim Value As MapValue = OutRec.Item(SchDex)
                                    Dim FldDef As FieldDefinition = FldDefs.Item(SchDex)
                                    Select Case Value.Type
                                        Case Constants.DataType.Character
                                            RetVal = Value.StrValue
                                        Case Constants.DataType.Integer32
                                            RetVal = Value.Int32Value.ToString
                                        Case Constants.DataType.Point3d
                                            RetVal = ToStringXYZ(Value.Point, "")     '| One Value Only
                                        Case Constants.DataType.Real
                                            RetVal = Value.DoubleValue.ToString
                                    End Select
                                    ' A name repeated by a later record of this table overwrites
                                    ' the earlier value, so the last record's values are returned.
                                    OutDic(FldDef.Name) = RetVal     '| Add Value to Dictionary
                                Next 'Field
                            Next 'OutRec
                        End If 'OutRecPack.Count > 0
                    End Using 'OutRecPack
                End Using 'OutTbl

            Case "PS"       '| Property Set type

                ' Only the property set whose definition the key names is read.
                For Each ReOid As ObjectId In PropertyDataServices.GetPropertySets(OutEnt)
                    Dim ReSet As PropertySet = ReOid.GetObject(OpenMode.ForRead)
                    Dim PrpDef As ObjectId = ReSet.PropertySetDefinition
                    Dim FldDef As PropertySetDefinition = PrpDef.GetObject(OpenMode.ForRead)
                    ' The name test uppercases both sides, so it ignores case.
                    If FldDef.Name.ToUpper <> TblNam.ToUpper Then Continue For
                    Dim ReCol As PropertySetDataCollection = ReSet.PropertySetData
                    ' Data cells and property definitions are paired by position. The value is
                    ' taken as GetData's text, so a TrueFalse property reads as the text form of
                    ' its Boolean.
                    For FldDex As Integer = 0 To ReCol.Count - 1
                        Dim DefSet = FldDef.Definitions.Item(FldDex)
                        Dim RetVal = ReCol.Item(FldDex).GetData.ToString  '|Returns 0,1
                        ' Add throws on a repeated name, which would happen if the entity carried
                        ' two sets with this definition.
                        OutDic.Add(DefSet.Name, RetVal)
                    Next
                Next

        End Select

        Return OutDic

    End Function

    ''' <summary>
    ''' Gathers one table per Object Data table and per property set definition into a DataSet named
    ''' after the drawing. XData is not included.
    ''' </summary>
    Public Function GetDataSet(Optional ByVal OidLst As List(Of ObjectId) = Nothing) As DataSet      'Data for Models

        ' The ".dwg" text is removed with a case-sensitive Replace, so a drawing name with an
        ' uppercase extension keeps it in the DataSet name.
        Dim RetSet As New DataSet(DwgName(ActEdt).Replace(".dwg", ""))
        Dim RetTbl As DataTable = Nothing

        ' With no list given, an empty one is used. Object Data tables then hold only their
        ' columns, and property set tables keep their Handle column because the list is not
        ' Nothing.
        If OidLst Is Nothing Then OidLst = New List(Of ObjectId)

        '| Get Object Data Tables
        Dim App = HostMapApplicationServices.Application
        Dim TblLst = App.ActiveProject.ODTables.GetTableNames
        For Each TblNam As String In TblLst
            ' Object Data keys are uppercased here, while property set names below are passed as
            ' stored. Each table's name comes from GetDataTable.
            RetTbl = GetDataTable("OD¦" & TblNam.ToUpper, OidLst)
            RetSet.Tables.Add(RetTbl)
        Next

        '| Get Property Set Tables
        Dim DicSet As New DictionaryPropertySetDefinitions(ActDbs)
        For Each DefNam In DicSet.NamesInUse
            RetTbl = GetDataTable("PS¦" & DefNam, OidLst)
            RetSet.Tables.Add(RetTbl)
        Next

        Return RetSet

    End Function

    ''' <summary>
    ''' Maps each store key to a description for display: empty text for XData, the table name for
    ''' Object Data, and the definition's description for property sets.
    ''' </summary>
    Public Function GetDescriptions() As Dictionary(Of String, String)

        Dim RetDic As New Dictionary(Of String, String)

        '| Get Extended Data Information (Definition from AutoCAD)
        Dim RegTbl As RegAppTable = ActDbs.RegAppTableId.GetObject(OpenMode.ForRead)
        If RegTbl.Has(XdaNam) Then
            ' The XData key appears only when the application is registered, even if no entity
            ' carries data yet.
            RetDic.Add("XD¦" & XdaNam.ToUpper, "")
        End If

        '| Get Object Data Information
        Dim App = HostMapApplicationServices.Application
        Dim TblLst = App.ActiveProject.ODTables.GetTableNames
        For Each TblNam As String In TblLst
            Using Tbl = App.ActiveProject.ODTables.Item(TblNam)
                ' Keys are uppercased before Add, so two tables whose names differ only by case
                ' would give the same key and make Add throw.
                RetDic.Add("OD¦" & Tbl.Name.ToUpper, Tbl.Name)
            End Using
        Next

        '| Get Property Set Information
        Dim DicSet As New DictionaryPropertySetDefinitions(ActDbs)
        For Each DefNam In DicSet.NamesInUse
            Dim DicOid = DicSet.GetAt(DefNam)
            Dim DefSet As PropertySetDefinition = DicOid.GetObject(OpenMode.ForRead)
            RetDic.Add("PS¦" & DefSet.Name.ToUpper, DefSet.Description)
        Next

        Return RetDic

    End Function

    ''' <summary>
    ''' Returns the ids of entities that carry data in the store named by DatKey. XData is found by
    ''' a drawing-wide selection on the key's name. Object Data and property sets are found by
    ''' walking model space.
    ''' </summary>
    Public Function GetObjectIds(ByVal DatKey As String) As List(Of ObjectId)

        Dim RetLst As New List(Of ObjectId)

        Dim KeyTyp = DatKey.Substring(0, 2)
        Dim TblNam = DatKey.Substring(3)

        Select Case KeyTyp
            Case "XD"   '| Gets objects and Extended Entity Data section
                Dim Argument As New List(Of TypedValue)
                Argument.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, TblNam))
                Dim Filter As New SelectionFilter(Argument.ToArray)
                Dim OurSel As PromptSelectionResult = ActEdt.SelectAll(Filter)
                If OurSel.Value IsNot Nothing Then
                    RetLst.AddRange(OurSel.Value.GetObjectIds)
                End If
            Case "OD"   '| Get objects with Object Data records
                ' Every model space entity is tested against this one table. Entities outside
                ' model space are not found.
                Dim ModSpc = ModelSpace(ActDbs, OpenMode.ForWrite)
                Dim App = HostMapApplicationServices.Application
                Using OutTbl = App.ActiveProject.ODTables.Item(TblNam)
                    For Each OutOid In ModSpc
                        Using OutRec = OutTbl.GetObjectTableRecords(0, OutOid, Constants.OpenMode.OpenForRead, True)
                            If OutRec.Count > 0 Then
                                RetLst.Add(OutOid)
                            End If
                        End Using
                    Next
                End Using
            ' Any attached property set qualifies, not only one whose definition matches the name
            ' in the key.
            Case "PS"   '| Get objects with Property Set records
                Dim ModSpc = ModelSpace(ActDbs, OpenMode.ForWrite)
                For Each OutOid In ModSpc
                    Dim OutEnt As Entity = OutOid.GetObject(OpenMode.ForRead)
                    Dim PrpLst = PropertyDataServices.GetPropertySets(OutEnt)
                    If PrpLst.Count > 0 Then
                        RetLst.Add(OutOid)
                    End If
                Next
        End Select

        Return RetLst

    End Function

    ''' <summary>
    ''' Makes sure the entity has an empty data area in the store named by DatKey. It returns True
    ''' only when the XData branch writes a template; the OD and PS branches leave the result False
    ''' even after attaching.
    ''' </summary>
    Public Function Initialize(ByVal EntOid As ObjectId, ByVal DatKey As String) As Boolean

        Initialize = False

        Dim OutEnt As Entity = EntOid.GetObject(OpenMode.ForWrite)

        Dim KeyTyp = DatKey.Substring(0, 2)
        Dim TblNam = DatKey.Substring(3)

        Select Case KeyTyp

            Case "XD"   '| Check for Extended Data Area (Dictionary)
                ' Existing XData for the application is left as it is, so calling this again does
                ' not reset values.
                Dim XdaOut = OutEnt.GetXDataForApplication(XdaNam)
                If XdaOut Is Nothing Then
                    ' The application is registered before XData is written, because XData must
                    ' name a registered application.
                    SupExtDatabase.RegAppAdd(ActDbs, XdaNam)            '| Add to Registry
                    ' The template names come from FieldList. With fields WIDTH and TYPE the
                    ' entity receives "WIDTH¦" and "TYPE¦", which are entries with empty values.
                    Dim FldLst = FieldList(DatKey)                      '| collect all Dictionary Columns
                    Dim NamLst = DotNetSupp.GenDataTable.Names(FldLst)  '| collect names of Columns for Dictionary
                    Using OutArgs As New ResultBuffer
                        OutArgs.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, XdaNam))
                        For Each FldNam As String In NamLst
                            FldNam &= "¦"
                            OutArgs.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, FldNam))
                        Next
                        ' OutEnt was opened for write above, so this guard normally does nothing.
                        If Not OutEnt.IsWriteEnabled Then OutEnt.UpgradeOpen()
                        OutEnt.XData = OutArgs
                        Initialize = True
                    End Using
                End If

            Case "OD"   '| Check for Object Data Record (Table)

                Dim App = HostMapApplicationServices.Application
                Using OutTbl = App.ActiveProject.ODTables.Item(TblNam)
                    Using OutRecPack = OutTbl.GetObjectTableRecords(0, EntOid, Constants.OpenMode.OpenForWrite, True)
                        ' A blank initialised record is attached only when the entity has none in
                        ' this table.
                        If OutRecPack.Count = 0 Then
                            Using Rec = ObjectData.Record.Create()             '| Create a record suitable for adding.
                                OutTbl.InitRecord(Rec)              '| Initialize record with no-data
                                OutTbl.AddRecord(Rec, EntOid)       '| Attach the record to the entity
                            End Using
                        End If
                    End Using
                End Using

            Case "PS"   '| Property Set Area for Name and Category
                Dim DicSet As New DictionaryPropertySetDefinitions(ActDbs)
                If DicSet.Has(TblNam, ActTrn) Then      '| Adds Table Type as possible Data Set
                    Dim SetOid As ObjectId = DicSet.GetAt(TblNam)
                    Dim OutSet As ObjectIdCollection = PropertyDataServices.GetPropertySets(OutEnt)
                    ' The set is attached only when the entity has no property set of any
                    ' definition. An entity that already carries another set gets nothing from
                    ' this call.
                    If OutSet.Count = 0 Then    '| Adds Parameter to Empty Properties
                        PropertyDataServices.AddPropertySet(OutEnt, SetOid)
                    End If
                End If

        End Select

    End Function

    ''' <summary>
    ''' Makes sure a property set definition named TblNam exists, with no properties and applying to
    ''' the class names in ObjLst. It returns its key without uppercasing the name, unlike
    ''' DataTableKey.
    ''' </summary>
    Public Function SetDataInit(ByVal TblNam As String, Optional ByVal ObjLst As List(Of String) = Nothing) As String

        Dim RetKey = ""

        RetKey = "PS¦" & TblNam

        '| Check for Property Set Name Collection
        Dim CurDbs = ActDbs
        Dim CurDes As String = "C3DTools Created DataTable"
        Dim DicSet As New DictionaryPropertySetDefinitions(CurDbs)
        ' An existing definition is left unchanged, so ObjLst is ignored when the name is already
        ' taken.
        If Not DicSet.Has(TblNam, ActTrn) Then

            Dim NewSet As New Autodesk.Aec.PropertyData.DatabaseServices.PropertySetDefinition
            NewSet.SetToStandard(CurDbs)
            NewSet.SubSetDatabaseDefaults(CurDbs)
            NewSet.Description = CurDes
            Dim ApplyToClasses As New StringCollection()
            ' With no list, the applies-to filter is empty.
            If ObjLst IsNot Nothing Then
                For Each ObjStr As String In ObjLst
                    ApplyToClasses.Add(ObjStr)
                Next
            End If
            NewSet.SetAppliesToFilter(ApplyToClasses, False)
            DicSet.AddNewRecord(TblNam, NewSet)
            ' The new definition is registered with the active transaction right after the
            ' dictionary entry is added, so it is committed when the caller's transaction commits.
            ActTrn.AddNewlyCreatedDBObject(NewSet, True)

        End If

        Return RetKey

    End Function

    ''' <summary>
    ''' Writes a name-to-text dictionary into one entity's store named by DatKey and returns True
    ''' when the branch completes. Lookups in DatDic use the dictionary's own comparer, which
    ''' ignores case for dictionaries made by GetDataDict.
    ''' </summary>
    Public Function SetDataDict(ByVal EntOid As ObjectId, ByVal DatKey As String, ByVal DatDic As Dictionary(Of String, String)) As Boolean

        SetDataDict = False

        Dim KeyTyp = DatKey.Substring(0, 2)
        Dim TblNam = DatKey.Substring(3)
        Dim OutEnt As Entity = EntOid.GetObject(OpenMode.ForWrite)

        Select Case KeyTyp
            Case "XD"   '| Set Extended Data Area
                Dim OutDic As Dictionary(Of String, String) = SupExtEntity.GetExtended(OutEnt, XdaNam)
                For Each KeyVal As KeyValuePair(Of String, String) In DatDic
                    ' Keys in DatDic are added or overwritten. Entries that exist only on the
                    ' entity survive, so the write merges rather than replaces.
                    If Not OutDic.ContainsKey(KeyVal.Key) Then
                        OutDic.Add(KeyVal.Key, KeyVal.Value)
                    Else
                        OutDic.Item(KeyVal.Key) = DatDic.Item(KeyVal.Key)
                    End If
                Next
                SupExtEntity.SetExtended(OutEnt, OutDic, XdaNam)
                SetDataDict = True
            Case "OD"   '| Set Object Data Area (Record)
                Dim App = HostMapApplicationServices.Application
                Using OutTbl = App.ActiveProject.ODTables.Item(TblNam)
                    Using OutTbs = OutTbl.GetObjectTableRecords(0, EntOid, Constants.OpenMode.OpenForWrite, True)
                        ' Every existing record of this table on the entity is removed first, so
                        ' the entity ends with exactly the one record built below.
                        If OutTbs.Count > 0 Then
                            For Each OutRec In OutTbs
                                OutTbs.RemoveRecord()
                            Next
                        End If

                        Dim NewRec As Record = ObjectData.Record.Create()
                        OutTbl.InitRecord(NewRec)
                        Dim DefSet As FieldDefinitions = OutTbl.FieldDefinitions
                        ' Fields are taken by schema index. A field whose name is absent from
                        ' DatDic, or whose value is Nothing, keeps the default set by InitRecord.
                        For SchDex = 0 To NewRec.Count - 1
                            Dim NewVal As MapValue = NewRec.Item(SchDex)
                            Using FldDef As FieldDefinition = DefSet.Item(SchDex)
                                Dim FldNam = FldDef.Name
                                If FldNam IsNot Nothing Then
                                    If DatDic.ContainsKey(FldNam) Then
                                        Dim ColVal = DatDic.Item(FldNam)
                                        If ColVal IsNot Nothing Then
                                            Select Case NewVal.Type
                                                Case Constants.DataType.Character
                                                    NewVal.Assign(ColVal)
                                                Case Constants.DataType.Integer32
                                                    NewVal.Assign(GenStrings.ToInteger(ColVal))
                                                Case Constants.DataType.Point3d
                                                    Dim OutPnt As New Point3d
                                                    SetByString(OutPnt, ColVal)
                                                    NewVal.Assign(OutPnt)
                                                Case Constants.DataType.Real
                                                    NewVal.Assign(ToDouble(ColVal))
                                            End Select
                                        End If
                                    End If
                                End If
                            End Using
                        Next [SchDex]

                        ' The single new record is attached after all fields are set.
                        OutTbl.AddRecord(NewRec, EntOid)
                    End Using
                End Using
                SetDataDict = True
            Case "PS"   '| Set Property Set Data
                Dim DicSet As New DictionaryPropertySetDefinitions(ActDbs)
                ' When no definition of this name exists, nothing is written and the result stays
                ' False.
                If DicSet.Has(TblNam, ActTrn) Then      '| Adds Table Type as possible Data Set

                    Dim SetOid As ObjectId = DicSet.GetAt(TblNam)
                    Dim OutSet As ObjectIdCollection = PropertyDataServices.GetPropertySets(OutEnt)

                    ' The set is attached only when the entity carries no set of this definition yet.
                    If Not OutSet.Cast(Of ObjectId).Any(Function(Sid) CType(Sid.GetObject(OpenMode.ForRead), PropertySet).PropertySetDefinition = SetOid) Then
                        PropertyDataServices.AddPropertySet(OutEnt, SetOid)
                        OutSet = PropertyDataServices.GetPropertySets(OutEnt)
                    End If

                    For Each ReOid As ObjectId In OutSet
                        Dim ReSet As PropertySet = ReOid.GetObject(OpenMode.ForWrite)
                        Dim DefSet As PropertySetDefinition = ReSet.PropertySetDefinition.GetObject(OpenMode.ForWrite)
                        ' The set is matched by definition name with case ignored. Each property
                        ' present in DatDic is converted according to its data type, and List
                        ' properties are not written.
                        If DefSet.Name.ToUpper = TblNam.ToUpper Then        '| Set New values to Lists
                            Dim PrpCol = ReSet.PropertySetData
                            ' Data cells and definitions are paired by index, so the two
                            ' collections are expected to share order.
                            For FldDex As Integer = 0 To PrpCol.Count - 1
                                Dim FldDef = DefSet.Definitions(FldDex)
                                If DatDic.ContainsKey(FldDef.Name) Then
                                    Dim FldSet = PrpCol.Item(FldDex)
                                    Dim FldVal = DatDic.Item(FldDef.Name)
                                    Select Case FldDef.DataType
                                        Case DataType.TrueFalse
                                            FldSet.SetData(ToBoolean(FldVal))
                                        Case DataType.Integer
                                            FldSet.SetData(GenStrings.ToInteger(FldVal))
                                        Case DataType.Real
                                            FldSet.SetData(ToDouble(FldVal))
                                        Case DataType.Text
                                            FldSet.SetData(FldVal)
                                    End Select
                                End If
                            Next '| FldDex
                        End If
                    Next '| ReOid
                    SetDataDict = True
                End If
        End Select

    End Function

    ''' <summary>
    ''' Widens the applies-to filter of the property set definition named in the key so that it
    ''' covers the object class of every entity in OidLst. Only the name part of the key is used,
    ''' whatever the type.
    ''' </summary>
    Public Sub TableCheck(ByVal DatKey As String, ByVal OidLst As List(Of ObjectId))

        Dim KeyTyp = DatKey.Substring(0, 2)         '| XD, PS, OD
        Dim TblNam = DatKey.Substring(3)            '| Set by defined key
        Dim BakSet As New DictionaryPropertySetDefinitions(ActDbs)
        If BakSet.Has(TblNam, ActTrn) Then          '| Check if Property Set Exists
            Dim TarOid As ObjectId = BakSet.GetAt(TblNam)
            Dim TarSet As PropertySetDefinition = TarOid.GetObject(OpenMode.ForWrite)
            ' The current filter is read, extended with class names it lacks, and set again. For
            ' example, a filter holding only line entities gains polylines when one is in the
            ' list.
            Dim StrSet As System.Collections.Specialized.StringCollection = TarSet.AppliesToFilter
            For Each ChkOid In OidLst
                If Not StrSet.Contains(ChkOid.ObjectClass.Name) Then    '| Load Check Entity name for compatibility
                    StrSet.Add(ChkOid.ObjectClass.Name)
                End If
            Next
            TarSet.SetAppliesToFilter(StrSet, False)
        End If

    End Sub

    ''' <summary>
    ''' Lists store keys. With an invalid id, such as a null ObjectId, it lists every store defined
    ''' in the drawing. With a valid id, it lists only the stores that hold data on that entity. All
    ''' names are uppercased after the prefix.
    ''' </summary>
    Public Function TableList(ByVal EntOid As ObjectId) As List(Of String)

        '| Returns List of Tables that is supported, and is active on this entity
        '| IE. Label lists will then be retrieved from this info.

        Dim RetLst As New List(Of String)

        '| Check for Extended Data Type Marking and AutoCAD Commands
        Dim RegTbl As RegAppTable = ActDbs.RegAppTableId.GetObject(OpenMode.ForRead)
        If RegTbl.Has(XdaNam) Then                  '| Get Extended Data Tag
            ' In drawing-wide mode the XD key is listed only if at least one entity carries the
            ' application's XData, not merely because the application is registered.
            If Not EntOid.IsValid Then
                Dim FltArg As New List(Of TypedValue)   '| create Argument Array
                FltArg.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, XdaNam))
                Dim FltDat As New SelectionFilter(FltArg.ToArray)
                Dim SelRes As PromptSelectionResult = ActEdt.SelectAll(FltDat)
                If SelRes.Value IsNot Nothing Then
                    RetLst.Add("XD¦" & XdaNam.ToUpper)
                End If
            Else
                Dim OutEnt As Entity = EntOid.GetObject(OpenMode.ForRead)   '| Get Entity Object
                Dim XdaOut = OutEnt.GetXDataForApplication(XdaNam)          '| Get Extended Data Information
                If XdaOut IsNot Nothing Then
                    RetLst.Add("XD¦" & XdaNam.ToUpper)
                End If
            End If
        End If

        '| Check for Object Data tables and Commands
        Dim App = HostMapApplicationServices.Application            '| Get Tables on Project
        Dim TblLst = App.ActiveProject.ODTables.GetTableNames()     '| Get Complete list of names
        ' Drawing-wide mode lists every Object Data table name without checking records.
        If Not EntOid.IsValid Then              '| Retrieve only names (No test)
            For Each TblNam As String In TblLst
                RetLst.Add("OD¦" & TblNam.ToUpper)
            Next
        Else
            For Each TblNam As String In TblLst
                Using Tbl = App.ActiveProject.ODTables.Item(TblNam)
                    Using OutRecPack = Tbl.GetObjectTableRecords(0, EntOid, Constants.OpenMode.OpenForRead, True)
                        If OutRecPack.Count > 0 Then        '| Adds Table Name to Directory
                            RetLst.Add("OD¦" & TblNam.ToUpper)
                        End If
                    End Using
                End Using
            Next
        End If

        '| Check for Propery Data tables and Commands
        If Not EntOid.IsValid Then
            ' Drawing-wide mode lists every property set definition name in use.
            Dim DicSet As New DictionaryPropertySetDefinitions(ActDbs)      '| Get Complete List of Names
            For Each DefNam In DicSet.NamesInUse
                RetLst.Add("PS¦" & DefNam.ToUpper)
            Next
        Else
            Dim OutEnt As Entity = EntOid.GetObject(OpenMode.ForRead)       '| Get Only Sets with Data present
            ' One key is added per attached set, so an entity carrying two sets of the same
            ' definition yields the same key twice.
            For Each ReOid As ObjectId In PropertyDataServices.GetPropertySets(OutEnt)

                Dim ReAdd As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

                Dim ReSet As PropertySet = ReOid.GetObject(OpenMode.ForRead)
                Dim PrpDef As ObjectId = ReSet.PropertySetDefinition

                Dim FldDef As PropertySetDefinition = PrpDef.GetObject(OpenMode.ForRead)
                Dim ReCol As PropertySetDataCollection = ReSet.PropertySetData
                For FldDex As Integer = 0 To ReCol.Count - 1
                    Dim DefSet = FldDef.Definitions.Item(FldDex)
                    Dim RetVal = ReCol.Item(FldDex).GetData.ToString  '|Returns 0,1
                    ReAdd.Add(DefSet.Name, RetVal)
                Next
                RetLst.Add("PS¦" & FldDef.Name.ToUpper)
            Next
        End If

        Return RetLst

    End Function

    ''' <summary>
    ''' Removes a store from one entity when EntOid is valid, or from the whole drawing when it is
    ''' not. The result says whether something was removed.
    ''' </summary>
    Public Function TableRemove(ByVal DatKey As String, ByVal EntOid As ObjectId) As Boolean

        TableRemove = False

        Dim KeyTyp = DatKey.Substring(0, 2)
        Dim TblNam = DatKey.Substring(3)

        Select Case KeyTyp

            Case "XD"       '| Erase Extended Data Tag

                If EntOid.IsValid Then  '| Clear Entity assigned data
                    Dim OutEnt As Entity = EntOid.GetObject(OpenMode.ForWrite)
                    ' Writing XData that holds only the application name removes that
                    ' application's XData from the entity.
                    OutEnt.XData = New ResultBuffer(New TypedValue() {New TypedValue(DxfCode.ExtendedDataRegAppName, XdaNam)})
                    TableRemove = True
                Else
                    Dim RegOid As ObjectId = ActDbs.RegAppTableId
                    Dim RegTbl As RegAppTable = RegOid.GetObject(OpenMode.ForRead)
                    If RegTbl.Has(XdaNam) Then
                        Dim FltArg As New List(Of TypedValue)
                        FltArg.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, XdaNam))
                        Dim FltDat As New SelectionFilter(FltArg.ToArray)
                        ' Every entity carrying the application's XData is cleared with the same
                        ' one-entry buffer before the registration itself is removed.
                        Dim SelRes As PromptSelectionResult = ActEdt.SelectAll(FltDat)
                        If SelRes.Value IsNot Nothing Then                  ' Create An Empty XData For Current Application
                            Using OutRes As New ResultBuffer
                                OutRes.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, XdaNam))
                                For Each OutOid As ObjectId In SelRes.Value.GetObjectIds
                                    Dim OutEnt As Entity = OutOid.GetObject(OpenMode.ForWrite)
                                    OutEnt.XData = OutRes                       ' Remove XData From Processed Entity
                                Next
                            End Using
                        End If
                        Dim EntLst As New ObjectIdCollection
                        RegOid = RegTbl.Item(XdaNam)
                        Dim RegPtr As RegAppTableRecord = RegOid.GetObject(OpenMode.ForWrite)
                        EntLst.Add(RegPtr.ObjectId)
                        ' Purge leaves in the collection only ids that nothing references. The
                        ' registration is erased only if it is still in the list, which means the
                        ' clearing above freed it.
                        ActDbs.Purge(EntLst)                                ' Make Unused XData Name Eligible For Erase
                        If EntLst.Count > 0 Then
                            For Each OutOid As ObjectId In EntLst
                                Dim DelObj As DBObject = OutOid.GetObject(OpenMode.ForWrite)
                                DelObj.Erase()      ' Remove XData Name From AutoCAD Database
                            Next
                        End If
                        TableRemove = True
                    End If
                End If

            Case "OD"       '| Erase Object Data Item

                If EntOid.IsValid Then  '| Erase Entity Assigned Object Data
                    Dim OutEnt As Entity = EntOid.GetObject(OpenMode.ForWrite)
                    Dim App = HostMapApplicationServices.Application
                    Using OutTbl = App.ActiveProject.ODTables.Item(TblNam)
                        Using OutRecPack = OutTbl.GetObjectTableRecords(0, EntOid, Constants.OpenMode.OpenForWrite, True)
                            If OutRecPack.Count > 0 Then
                                ' Each pass removes the current record, so all of this table's
                                ' records leave the entity.
                                For Each OutRec In OutRecPack
                                    OutRecPack.RemoveRecord()
                                Next
                                TableRemove = True
                            End If
                        End Using
                    End Using
                Else
                    ' Drawing-wide removal deletes the whole Object Data table definition when it
                    ' exists.
                    Dim App = HostMapApplicationServices.Application
                    If App.ActiveProject.ODTables.IsTableDefined(TblNam) Then
                        App.ActiveProject.ODTables.RemoveTable(TblNam)
                        TableRemove = True
                    End If
                End If

            Case "PS"       '| Erase Property Set

                If EntOid.IsValid Then  '| Remove Assigned Property Set Records from Entity
                    Dim OutEnt As Entity = EntOid.GetObject(OpenMode.ForWrite)
                    ' Every property set on the entity is erased, not only the one named in the
                    ' key.
                    For Each OutOid As ObjectId In PropertyDataServices.GetPropertySets(OutEnt)
                        Dim DelSet As PropertySet = OutOid.GetObject(OpenMode.ForWrite)
                        DelSet.Erase()
                    Next
                    TableRemove = False
                Else    '| Remove Empty Property Sets
                    Dim DicSet As New DictionaryPropertySetDefinitions(ActDbs)
                    If DicSet.Has(TblNam, ActTrn) Then
                        Dim DelOid As ObjectId = DicSet.GetAt(TblNam)
                        ' Drawing-wide removal erases the property set definition itself.
                        Dim DelSet As PropertySetDefinition = DelOid.GetObject(OpenMode.ForWrite)
                        DelSet.Erase()
                        TableRemove = True
                    End If
                End If

        End Select

    End Function

    ''' <summary>
    ''' Renames a table when both keys have the same type, the old name exists and the new name is
    ''' free; otherwise it returns False. XData tables can never be renamed.
    ''' </summary>
    Public Function TableRename(ByVal OldKey As String, ByVal NewKey As String) As Boolean

        TableRename = False

        Dim Typ1 = OldKey.Substring(0, 2)
        Dim Nam1 = OldKey.Substring(3)
        Dim Typ2 = NewKey.Substring(0, 2)
        Dim Nam2 = NewKey.Substring(3)

        If Typ1.Equals(Typ2) Then
            Select Case Typ1
                Case "XD"           '| No table rename possible

                    TableRename = False

                Case "OD"           '| Rename Object Data Table if new value not exists

                    Dim App = HostMapApplicationServices.Application
                    Dim TblSys = App.ActiveProject.ODTables
                    If TblSys.IsTableDefined(Nam1) Then
                        If Not TblSys.IsTableDefined(Nam2) Then
                            App.ActiveProject.ODTables.RenameTable(Nam1, Nam2)
                            TableRename = True
                        End If
                    End If

                Case "PS"           '| Rename Property Set schema if new value not exists

                    Dim DicSet As New DictionaryPropertySetDefinitions(ActDbs)
                    If DicSet.Has(Nam1, ActTrn) Then
                        If Not DicSet.Has(Nam2, ActTrn) Then
                            Dim SetOid As ObjectId = DicSet.GetAt(Nam1)
                            Dim SetDef As PropertySetDefinition = SetOid.GetObject(OpenMode.ForWrite)
                            ' The rename goes through the definitions dictionary within the active
                            ' transaction. The definition was opened for write just before.
                            DicSet.Rename(Nam1, Nam2, ActTrn)
                            TableRename = True
                        End If
                    End If

            End Select
        End If

    End Function

    ''' <summary>
    ''' Flattens all property sets on an entity into one name-to-text dictionary. When two sets
    ''' share a property name, the first set read keeps its value and later ones are ignored. Names
    ''' are compared with case counted.
    ''' </summary>
    Public Function PropEntityData(ByVal PrcOid As ObjectId) As Dictionary(Of String, String)

        Dim RetDic As New Dictionary(Of String, String)
        Dim PrcEnt As Entity = PrcOid.GetObject(OpenMode.ForRead)
        Dim PrpSet = PropertyDataServices.GetPropertySets(PrcEnt)
        For Each EnsOid As ObjectId In PrpSet
            Dim ReSet As PropertySet = EnsOid.GetObject(OpenMode.ForRead)
            Dim PrpOid As ObjectId = ReSet.PropertySetDefinition
            Dim PrpDef As PropertySetDefinition = PrpOid.GetObject(OpenMode.ForRead)
            For Each PrpDes As PropertyDefinition In PrpDef.Definitions
                If Not RetDic.ContainsKey(PrpDes.Name) Then
                    Dim PrpDex = ReSet.PropertyNameToId(PrpDes.Name)
                    ' Values are read by property name and turned to text with ToString.
                    Dim PrpVal As String = ReSet.GetAt(PrpDex).ToString
                    RetDic.Add(PrpDes.Name, PrpVal)
                End If
            Next
        Next

        Return RetDic

    End Function

    ''' <summary>
    ''' Collects the property set keys used by any entity in the list, in "PS¦NAME" form with the
    ''' name uppercased. Each key is passed to GenStrings.CheckAdd before the list is sorted.
    ''' </summary>
    Public Function PropDataTables(ByVal OidLst As List(Of ObjectId)) As List(Of String)

        Dim RetLst As New List(Of String)
        For Each OutOid In OidLst
            Dim OutEnt As Entity = OutOid.GetObject(OpenMode.ForRead)
            Dim PrpLst = PropertyDataServices.GetPropertySets(OutEnt)
            For Each EnsOid As ObjectId In PrpLst
                Dim ReSet As PropertySet = EnsOid.GetObject(OpenMode.ForRead)
                Dim PrpOid As ObjectId = ReSet.PropertySetDefinition
                Dim PrpDef As PropertySetDefinition = PrpOid.GetObject(OpenMode.ForRead)
                DotNetSupp.GenStrings.CheckAdd(RetLst, "PS¦" & PrpDef.Name.ToUpper)
            Next
        Next

        RetLst.Sort()               '| Sorting required for linkage

        Return RetLst

    End Function

End Module
