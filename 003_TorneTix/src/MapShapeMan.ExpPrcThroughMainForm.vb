Imports DataTable = System.Data.DataTable
Imports DataColumn = System.Data.DataColumn
Imports DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.IO

Partial Public Class MapShapeMan
    Inherits System.Windows.Forms.Form

    ' Declarations

    ' Controls

    Private Sub ExpPrc_Click(sender As Object, e As EventArgs) Handles ExpPrc.Click

        ' Globals
        Dim RtnStr As String = ""                                          ' Return String

        ' Assert Folder
        If Not IO.Directory.Exists(ExpFol.Text) Then
            RtnStr = "Invalid Output Folder Selected"
            GoTo Bypass
        End If

        ' Must have one or more source layer chosen
        If ExpLst.Items.Count = 0 Then
            ' Only an empty list stops the export here. An empty dictionary is caught next.
            RtnStr = "No Source Grouping Designated"
            GoTo Bypass
        End If

        ' Must have a location dictionary
        If ExpDic.Count = 0 Then
            RtnStr = "Export Dictionary Not Initialized"
            GoTo Bypass
        End If

        ' Process only if valid
Bypass: If GenStrings.IsInvalid(RtnStr) Then

            ' Initialize Output WKT and Report Status
            Dim WktStr As String = "" : WktStr = Project.WktInfo(Project.DwgCodeGet())

            '************************************************************
            ' Create the Translation Dictionary
            Dim TrnDic = TranslateDict() : SupExtDictionary.SwapColumns(TrnDic)

            ' Initialize the Progress Bar
            Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", ExpDic.Count)

            ' Start the Primary Transaction
            Using TrnAct As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                ' Get a Table Manifest (For XRef Validation)
                Dim TblLst As List(Of String) = EntityData.TableList(ObjectId.Null)

                ' Loop through the dictionary
                For Each KvP In ExpDic

                    ' Globals
                    Dim IdsLst As List(Of ObjectId) = KvP.Value
                    ' The upper-cased key is used for list selection and for every tree node
                    ' lookup, so those names must follow the same form.
                    Dim ShpNam As String = KvP.Key.ToUpper

                    ' Highlight the current item and update the Status Display
                    ExpLst.SelectedItem = ShpNam
                    Call SupExtEditor.SetStatus(SupExtEditor.ActEdt, ShpNam)

                    ' Extract the TypeCode & TypeName
                    Dim PosSta As Integer = ShpNam.IndexOf("(", 0)                                          ' Opening Parenthesis
                    Dim PosEnd As Integer = ShpNam.IndexOf(")", 0)                                          ' Closing Parenthesis
                    Dim PosStr As String = ShpNam.Substring(PosSta, PosEnd - PosSta + 1)                    ' Insert String
                    Dim TypCod As Integer = GenStrings.Extract(PosStr, "(", ")")                            ' Type Code
                    Dim TypNam As String = ShpNam.Replace(PosStr, "").Trim                                  ' Type Name
                    ' The file name is the upper-cased type name placed directly in the chosen
                    ' folder. An existing file of that name is created over.
                    Dim ShpFil As String = ExpFol.Text & "\" & TypNam & ".shp"

                    ' Assert FileLock
                    If Not GenSystem.FileInUse(ShpFil) Then

                        ' Process only if features are present
                        If IdsLst.Count > 0 Then

                        ' Initialize the main DataTable
                        Dim DatTab As New DataTable() : DatTab.TableName = TypNam : DatTab.Columns.Add("Handle", GetType(String))

                        ' Populate the data table with entity handles
                        For Each ObjIdv In IdsLst : DatTab.Rows.Add(ObjIdv.Handle.Value.ToString("X")) : Next

                        '**************************************
                        'Add the FeatCad Data to the table
                        Dim DSrStr = GroupToTable(ShpNam)                                                   ' Associated DataTable Name
                        If GenStrings.IsValid(DSrStr) Then

                            'Assert that we got work to do
                            Dim CadFld() As TreeNode = ExpTre.Nodes(0).Nodes.Find(ShpNam & "_DATA", True)
                            ' Data fields are added only when exactly one matching _DATA node
                            ' exists. With none or with duplicates this step is skipped.
                            If CadFld.Length = 1 Then

                                ' Extract CadData as a datatable to start ... add to the grand table later when only selected
                                Dim FldNam As New List(Of String)                                               ' FieldName List for Selective Update
                                Dim CadDat As DataTable = EntityData.GetDataTable(DSrStr, IdsLst, False)        ' Extract DataTable (Data Only)

                                ' Loop through the 'shadow' dataset to add columns to the DATAFRAME (ONLY if not already full) but record field names
                                For Each DatClm As DataColumn In CadDat.Columns

                                    ' Assert if the Tree List Entry is Vaild and Checked
                                    Dim PrpNam As String = ShpNam & "_DATA" & "_" & DatClm.ColumnName    ' Get the tree node name 
                                    Dim TreNod() As TreeNode = ExpTre.Nodes(0).Nodes.Find(PrpNam, True)   ' Find the node to the search root
                                    If TreNod.Length = 1 Then
                                        If TreNod(0).Checked Then

                                            ' If a column has already been added 'dont add a second similar column (first one works)
                                            If Not DatTab.Columns.Contains(DatClm.ColumnName) Then
                                                ' Columns already present, including Handle, are not
                                                ' added again or listed in FldNam. The source that
                                                ' added a column first keeps it.
                                                DatTab.Columns.Add(DatClm.ColumnName, DatClm.DataType)          ' Add thE COLUMN
                                                FldNam.Add(DatClm.ColumnName)                                   ' Add the column tagName (maintain order) for reconciliation
                                            End If
                                        End If
                                    End If
                                Next

                                ' Loop through the 'shadow' CadDat data set to fully update the dataframe rows as appropriate
                                For Each DatRow As DataRow In CadDat.Rows

                                    ' Match the 'shadow' DateTable Row to the 'target' Data Table Rows             
                                    Dim RowId As String = CStr(DatRow("Handle"))                                            ' Get the RowId of the 'shadow' row
                                    ' Handles are hex digits only, so the quoted filter needs no
                                    ' escaping. Exactly one match is required: an id listed twice
                                    ' in IdsLst gives two Handle rows, and its data is then
                                    ' skipped.
                                    Dim FndRow() As DataRow = DatTab.Select("Handle = '" & RowId & "'")                     ' Find the corresponding 'target' row (MUST be unique by query !!!)

                                    ' Process if only one row is found
                                    If FndRow.Length = 1 Then
                                        ' Only columns this source added are copied, so values
                                        ' from an earlier source are never overwritten.
                                        For Each FldStr As String In FldNam : FndRow(0).Item(FldStr) = DatRow.Item(FldStr) : Next
                                    End If

                                Next

                            End If
                        End If

                        '********************************************************************
                        ' Update all properties here
                        Dim SrcDst As DataSet = ExtProperties.GetDataSet(IdsLst)                                ' General Properties Source Dataset
                        ' Properties merge only when the ids yield a single table. With several
                        ' object types the properties are skipped and reported, but the file is
                        ' still written with the other fields.
                        If SrcDst.Tables.Count = 1 Then

                            ' Globals
                            Dim FldNam As New List(Of String)                                                   ' FieldName List for Selective Update
                            Dim PrpTab As DataTable = SrcDst.Tables(0)                                          ' Target Property DataTable

                            ' Loop through the 'property' DataStet to add columns to the DATAFRAME (ONLY if not already full) but record field names
                            For Each PrpClm As DataColumn In PrpTab.Columns

                                ' Assert if the Tree List Entry is Vaild and Checked
                                Dim PrpNam As String = ShpNam & "_PROP" & "_" & PrpClm.ColumnName     ' Get the tree node name 
                                Dim TreNod() As TreeNode = ExpTre.Nodes(0).Nodes.Find(PrpNam, True)   ' Find the node to the search root
                                If TreNod.Length = 1 Then
                                    If TreNod(0).Checked Then

                                        ' If a column has already been added 'dont add a second similar column (first one works)
                                        If Not DatTab.Columns.Contains(PrpClm.ColumnName) Then
                                            DatTab.Columns.Add(PrpClm.ColumnName, PrpClm.DataType)          ' Add thE COLUMN
                                            ' Same rule as the data fields: a property with the
                                            ' same name as a data column is dropped.
                                            FldNam.Add(PrpClm.ColumnName)                                   ' Add the column tagName (maintain order) for reconciliation
                                        End If
                                    End If
                                End If
                            Next

                            ' Loop through the 'property' DataStet rows and properties data to the target datatable
                            For Each PrpRow As DataRow In PrpTab.Rows

                                ' Match the 'shadow' DateTable Row to the 'target' Data Table Rows             
                                Dim RowId As String = CStr(PrpRow("Handle"))                                            ' Get the RowId of the 'shadow' row
                                Dim FndRow() As DataRow = DatTab.Select("Handle = '" & RowId & "'")                     ' Find the corresponding 'target' row (MUST be unique by query !!!)

                                ' Process if only one row is found
                                If FndRow.Length = 1 Then
                                    For Each FldStr As String In FldNam
                                        FndRow(0).Item(FldStr) = PrpRow.Item(FldStr)
                                    Next
                                End If
                            Next

                            ' Error Report
                        Else
                            Dim TabLst As New List(Of String)
                            For Each PrpTab As DataTable In SrcDst.Tables
                                TabLst.Add(PrpTab.TableName)
                            Next
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error: [" & ShpNam & "] Multiple Object Types [" & GenStrings.Joined(TabLst, ",") & "]", True)
                        End If

                        '********************************************************************
                        ' Finally, Set Write the "EXTRA" fields to the table
                        Dim XtrLst As New List(Of String)                                                       ' FieldName List for Selective Update
                        ' This assumes the tree holds a node named exactly ShpNam. NodLst(0)
                        ' throws if none is found.
                        Dim NodLst() As TreeNode = ExpTre.Nodes(0).Nodes.Find(ShpNam, True)                     ' Get the node for the menu selection
                        For Each FldNod As TreeNode In NodLst(0).Nodes

                            ' Look for the "Extra" tagname in the treenode name
                            If FldNod.Name.Contains("XTRA") Then

                                ' Parse the Application Data and Update
                                Dim AppNam As String = FldNod.Text                                          ' Extract the Current Tag
                                For Each FldItm As TreeNode In FldNod.Nodes
                                    If FldItm.Checked Then
                                        If Not DatTab.Columns.Contains(FldItm.Text) Then
                                            ' The Tag of each checked extra-field node must hold a
                                            ' System.Type, because it becomes the column's data
                                            ' type.
                                            DatTab.Columns.Add(FldItm.Text, CType(FldItm.Tag, Type))        ' Add the column
                                            XtrLst.Add(FldItm.Text)                                         ' Add the column tagName (maintain order) for reconciliation
                                        End If
                                    End If
                                Next
                            End If
                        Next

                        ' Update Here if items present
                        If XtrLst.Count > 0 Then
                            For Each EntId As ObjectId In IdsLst
                                Dim DatPrp As Dictionary(Of String, String) = EntityData.PropEntityData(EntId) ' Extract Properties
                                Dim RowStr As String = EntId.Handle.Value.ToString("X")
                                Dim FndRow() As DataRow = DatTab.Select("Handle = '" & RowStr & "'")

                                ' Process if only one row is found
                                If FndRow.Length = 1 Then
                                    For Each ExtStr As String In XtrLst
                                        If DatPrp.ContainsKey(ExtStr) Then
                                            ' Extra fields the entity does not carry stay DBNull,
                                            ' which is written as an empty string.
                                            FndRow(0).Item(ExtStr) = DatPrp(ExtStr)
                                        End If
                                    Next
                                End If

                            Next
                        End If

                        ' Rename 'FeatId' to 'FeatIdX' if not already present
                        If (DatTab.Columns.Contains("FeatId") And (Not DatTab.Columns.Contains("FeatIdX"))) Then
                            ' The rename happens only when FeatIdX is free, because a DataTable
                            ' rejects a second column with the same name.
                            DatTab.Columns("FeatId").ColumnName = "FeatIdX"
                        End If

                        ' Now Create the ShapeFile
                        Dim FldLst As List(Of GenDataTable.DataField) = GenDataTable.FieldAnalyzeTable(DatTab, TrnDic, True)
                        Using ShpFlg As New ShapeFile()

                            ' Open the ShapeFile
                            ShpFlg.Create(ShpFil, TypCod)
                            ShpFlg.AddFields(FldLst)

                            ' Write Features
                            For Each ObjIdv In IdsLst

                                ' Get the respective entity
                                Dim ObjEnt As Entity = ObjIdv.GetObject(OpenMode.ForRead)

                                ' Finally, write the data based on type
                                Select Case ShpFlg.FileCode
                                    Case 1, 11, 21                                                                      ' Point, PointZ, PointM
                                        Dim Pt3Tmp As List(Of Point3d) = SupExtEntity.Points(ObjEnt, -1)                ' Container
                                        ' Only the first point returned for the entity is written.
                                        ShpFlg.WritePoint(Pt3Tmp(0))                                                    ' Write Point (No Container required)

                                    Case 3, 5, 13, 15, 23, 25                                                           ' PolyLine, Polygon (Z, M)
                                        Dim LstTmp As List(Of Point3d) = SupExtEntity.Points(ObjEnt, -1)                ' Container
                                        ' The entity's points are written as one single-part
                                        ' feature.
                                        Dim LstLst As New List(Of List(Of Point3d))(New List(Of Point3d)() {LstTmp})    ' Pack the Points List into the container
                                        ShpFlg.WritePoints(LstLst)                                                      ' Write the Points

                                    ' These codes have no geometry writer here. Their features get
                                    ' an attribute record but no shape.
                                    Case 4, 14 ' Not supported
                                    Case 2, 12, 22, 24 ' Not supported

                                End Select

                                ' Finally, Update the Attribute Tables
                                If (Not DatTab Is Nothing) Then
                                    Dim DatDic As New Dictionary(Of String, String)                                 ' Initialize
                                    Dim RowId As String = ObjIdv.Handle.Value.ToString("X")                         ' Get the RowId
                                    Dim FndRow() As DataRow = DatTab.Select("Handle = '" & RowId & "'")             ' Find the corresponding 'target' row (MUST be unique by query !!!)
                                    ' Process if only one row is found
                                    If FndRow.Length = 1 Then
                                        For Each DatClm As DataColumn In DatTab.Columns                             ' Loop through the columns                                        
                                            Dim ClmNam As String = DatClm.ColumnName                                ' Point to the column name
                                            Dim CelVal As String = ""                                               ' Declare
                                            ' DBNull becomes an empty string. Other values are
                                            ' converted to String by implicit conversion.
                                            If Not IsDBNull(FndRow(0).Item(ClmNam)) Then CelVal = FndRow(0).Item(ClmNam)
                                            ' The translated name is the key the shapefile writer
                                            ' receives. Two columns that translate to the same
                                            ' name make Dictionary.Add throw.
                                            If (TrnDic.ContainsKey(ClmNam)) Then ClmNam = TrnDic.Item(ClmNam)       ' Get the translated column name 
                                            DatDic.Add(ClmNam, CelVal)                                              ' Add the column name & data
                                        Next
                                    End If
                                    ' WriteData runs even when no row matched. It then gets an
                                    ' empty dictionary, so each written feature is still followed
                                    ' by one attribute record.
                                    ShpFlg.WriteData(DatDic)
                                End If
                            Next

                        End Using

                        ' Write the Projection File here
                        If GenStrings.IsValid(WktStr) Then
                            ' The projection file takes the shapefile's base name, and it is
                            ' written only when the drawing code yields WKT text.
                            Dim PrjFil As String = IO.Path.ChangeExtension(ShpFil, ".prj")
                            File.WriteAllText(PrjFil, WktStr)
                        End If

                        End If

                    Else
                        ' A locked file is reported and skipped, and the loop goes on with the
                        ' next group.
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error: File [" & TypNam & "] Appears Locked (In Use) !!!", True)
                    End If

                    '*************************************************
                    ' Update the Progress Indicator and the Document
                    Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    ' Lets the list selection, status and progress bar repaint between files.
                    Call GenSystem.DoEvents()

                Next
                ' Clear the selection and the status
                ExpLst.SelectedItem = Nothing
                Call SupExtEditor.SetStatus(SupExtEditor.ActEdt, "")
                Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                ' Commit the changes and dispose of the transaction
                TrnAct.Commit()
            End Using
            ' The window closes only after every group has been processed and the transaction
            ' committed. Validation errors keep it open.
            Call Close()

            ' Report the error
        Else
            ' Only the first failed check is shown, because each check jumps straight here.
            MsgBox(RtnStr, MsgBoxStyle.Exclamation, Text)
        End If

    End Sub

    Private Sub RevFil_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RevFil.SelectedIndexChanged

        ' Globals
        Dim StrTim As Date = Now()                                                  ' Set Start Time
        Dim ShpFil As String = RevFil.Text                                          ' ShapeFile Name
        ' The file is looked up in RevDir under the name chosen in the list, with .shp appended.
        Dim FilNam As String = RevDir & "\" & ShpFil & ".shp"                       ' Source ShapeFile Name

        ' Display the Status
        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Loading [" & ShpFil.ToUpper & ".SHP] ... ", False) : Call GenSystem.DoEvents()

        ' Open the ShapeFile
        Using InpFil As New ShapeFile()

            ' Initialize and open
            InpFil.EchoCmds = False
            ' Opening quietly keeps the reader's own messages off the command line. Its errors are
            ' echoed after loading instead.
            InpFil.Open(FilNam)

            ' List of fields
            Dim FldLst As List(Of GenDataTable.DataField) = InpFil.FieldList

            ' Create a data pattern that matches the shapefile structure
            Dim DefTab As New DataTable(ShpFil)
            DefTab.Columns.Add("Name", GetType(String))
            DefTab.Columns.Add("Type", GetType(String))
            DefTab.Columns.Add("Len", GetType(String))
            DefTab.Columns.Add("Dec", GetType(String))
            For Each ColFld As GenDataTable.DataField In FldLst
                Dim DefRow As DataRow = DefTab.Rows.Add
                DefRow(0) = ColFld.FldNam
                DefRow(1) = ColFld.FldTyp
                DefRow(2) = ColFld.FldLen
                DefRow(3) = ColFld.FldDec
            Next

            RevFld.DataSource = DefTab
            ' Auto-sizing the field column lets the layout fit the definition grid to its
            ' contents.
            VueLyo.ColumnStyles(0).SizeType = SizeType.AutoSize
            RevFld.ScrollBars = ScrollBars.Vertical
            RevFld.AutoResizeColumns()

            ' Clear the drawing
            Call GenPanel.ClearAll(DwgVue)

            ' **** Refresh screen
            Dim OfsPad As Double = 2.5 : Dim OfsClr As Color = SystemColors.GradientActiveCaption
            Dim OfsTxt As String = "255," & OfsClr.R & "," & OfsClr.G & "," & OfsClr.B
            Dim OfsBak As String = "75," & OfsClr.R & "," & OfsClr.G & "," & OfsClr.B

            ' Format the Panel to the extents
            Call GenPanel.ClearAll(DwgVue) : Call GenPanel.SetWindow(DwgVue, InpFil.Extents.MinPoint.X - OfsPad, InpFil.Extents.MinPoint.Y - OfsPad, InpFil.Extents.MaxPoint.X + OfsPad, InpFil.Extents.MaxPoint.Y + OfsPad) : Call GenPanel.RedrawAll(DwgVue)

            ' Load the main data table 
            Dim MnTab As New DataTable(ShpFil)                                      ' Create a data pattern that matches the shapefile structure
            For Each ColFld As GenDataTable.DataField In FldLst
                Select Case ColFld.FldTyp
                    ' Character fields keep their declared width as MaxLength, so longer text
                    ' cannot be typed into the grid cell. Field types other than C, D, L, N and F
                    ' get no column, so their values are not shown.
                    Case "C" : MnTab.Columns.Add(ColFld.FldNam, GetType(String)) : MnTab.Columns.Item(ColFld.FldNam).MaxLength = ColFld.FldLen
                    Case "D" : MnTab.Columns.Add(ColFld.FldNam, GetType(Date))
                    Case "L" : MnTab.Columns.Add(ColFld.FldNam, GetType(Boolean))
                    Case "N", "F"
                        ' Numeric fields map by width and decimals. N(12,3) gives Double, N(10,0)
                        ' gives Long, N(4,0) gives Integer, and a width of 5 or less always fits
                        ' an Integer.
                        If ColFld.FldDec > 0 Then
                            MnTab.Columns.Add(ColFld.FldNam, GetType(Double))
                        ElseIf ColFld.FldLen > 5 Then
                            MnTab.Columns.Add(ColFld.FldNam, GetType(Long))
                        Else
                            MnTab.Columns.Add(ColFld.FldNam, GetType(Integer))
                        End If
                End Select
            Next

            ' Clear the extents table
            RevExt.Clear()

            ' Extract overlays and table
            Dim ObjCnt As Integer = InpFil.Count : Dim ShpTyp As Integer = InpFil.FileType
            ' Idx is zero-based, and point labels show Idx + 1.
            For Idx As Integer = 0 To ObjCnt - 1

                ' Extract by type
                Select Case InpFil.FileType
                    ' Only 2-D and Z points are drawn. Other point variants fall through without
                    ' an overlay or an extents entry.
                    Case ShapeSupport.ShapeType.Point, ShapeSupport.ShapeType.PointZ

                        ' Extract point
                        Dim GePt3 As Point3d = CType(InpFil.ReadPoint(Idx), Point3d)
                        Call GenPanel.AddOverlay(DwgVue, "S|255|255|0|0|0")
                        Call GenPanel.AddOverlay(DwgVue, "C|" & GePt3.X & "|" & GePt3.Y & "|2")
                        Call GenPanel.AddOverlay(DwgVue, "S|255|255|255|255|0")
                        Call GenPanel.AddOverlay(DwgVue, "A|" & GePt3.X & "|" & GePt3.Y & "|" & RevSiz.Text & "|" & (Idx + 1).ToString)

                        ' Add to the extents table
                        RevExt.Add(New Extents2d(GePt3.X, GePt3.Y, GePt3.X, GePt3.Y))

                    Case ShapeSupport.ShapeType.Polyline, ShapeSupport.ShapeType.Polygon, ShapeSupport.ShapeType.PolylineZ, ShapeSupport.ShapeType.PolygonZ

                        ' Instantiate a new extent
                        Dim GeExt As New Extents3d() : Dim ExtSet As Boolean = False

                        ' Extract the points
                        Call GenPanel.AddOverlay(DwgVue, "S|255|45|174|242|0")
                        Dim LinLst As List(Of List(Of Point3d)) = InpFil.ReadPoints(Idx)
                        ' A record with no parts adds no extents entry.
                        If LinLst.Count > 0 Then
                            For Each LinTmp In LinLst
                                ' Two-point parts are drawn as a single line. Longer parts are
                                ' drawn as a polyline with coordinates rounded to 3 decimals.
                                If LinTmp.Count = 2 Then
                                    Call GenPanel.AddOverlay(DwgVue, "L|" & LinTmp(0).X & "|" & LinTmp(0).Y & "|" & LinTmp(1).X & "|" & LinTmp(1).Y)
                                Else
                                    Dim DrwStr As String = "P|"
                                    For Idy As Integer = 0 To LinTmp.Count - 1
                                        DrwStr &= GenDouble.RoundTo(LinTmp(Idy).X, 3) & "," & GenDouble.RoundTo(LinTmp(Idy).Y, 3)
                                        DrwStr &= IIf(Idy < LinTmp.Count - 1, "|", "")
                                    Next
                                    Call GenPanel.AddOverlay(DwgVue, DrwStr)
                                End If

                                ' Add to the Extents
                                For Each PntTmp As Point3d In LinTmp
                                    If ExtSet Then GeExt.AddPoint(PntTmp) Else GeExt = New Extents3d(PntTmp, PntTmp) : ExtSet = True
                                Next

                            Next

                            ' Add to the extents table
                            RevExt.Add(SupExtExtents3d.To2D(GeExt))

                        End If

                    Case 2, 4, 12, 14 ' Not supported

                End Select

                ' Add the attribute data
                Dim PrpDic = InpFil.ReadData(Idx)
                ' One row is added for every record, whatever its geometry type, so grid row N
                ' always matches shape index N.
                Dim DatRow As DataRow = MnTab.Rows.Add 'Add the data row to the table

                ' Load the row, using property lookup to verify
                For Each DatCol As DataColumn In MnTab.Columns
                    ' Empty values leave the cell DBNull rather than converting them. Boolean and
                    ' date text is parsed, and everything else is assigned as the column type
                    ' accepts it.
                    If GenStrings.IsValid(PrpDic(DatCol.ColumnName)) Then
                        If DatCol.DataType.Name = "Boolean" Then
                            DatRow(DatCol.ColumnName) = GenStrings.ToBoolean(PrpDic(DatCol.ColumnName))
                        ElseIf DatCol.DataType.Name = "DateTime" Then
                            Dim DatStr As String = PrpDic(DatCol.ColumnName)
                            DatRow(DatCol.ColumnName) = GenDateTime.DateFromString(DatStr)
                        Else
                            DatRow(DatCol.ColumnName) = PrpDic(DatCol.ColumnName)
                        End If
                    End If
                Next

            Next

            ' Dump the overlays here and draw
            Call GenPanel.RedrawAll(DwgVue)

            ' Finally, load and display the datagrid
            IsInit = True
            ' IsInit stays True while the grid is bound and numbered, and it is cleared right
            ' after.
            RevGrd.SuspendLayout()
            RevGrd.DataSource = MnTab
            RevGrd.AutoResizeColumns()
            RevGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            RevGrd.EnableHeadersVisualStyles = False

            'Add Row Numbers for handy analysis .... note that using the "RowHeaderCell.value = Index" will NOT support resizing after record deletions
            For Each GroRow As DataGridViewRow In RevGrd.Rows
                GroRow.HeaderCell.Value = GroRow.Index : GroRow.Tag = GroRow.Index 'must add to tag to support datKeyDown co-op funcs

            Next

            RevGrd.ResumeLayout()
            ' No cell is current after loading, so nothing starts selected.
            RevGrd.CurrentCell = Nothing
            IsInit = False

            ' Flush
            Call GenSystem.DoEvents()

            Dim ErrLst = InpFil.ErrorList
            ' Reader errors are reported as a group after the whole file is loaded, and they do
            ' not stop the preview.
            If (ErrLst.Count <> 0) Then
                Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Errors: " & IO.Path.GetFileNameWithoutExtension(FilNam), True)
                For Each ErrTmp As String In ErrLst
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "  " & ErrTmp, True)
                Next
            End If

        End Using

        ' Display the Status
        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Loading [" & ShpFil.ToUpper & ".SHP] ... " & (Now.Subtract(StrTim)).TotalSeconds.ToString("0.0000 Seconds"), True) : Call GenSystem.DoEvents()

    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Settings are saved under the C3DTools key and ObjKey each time the window closes,
        ' whatever the closing path.
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "VerSpl", VerSpl.Panel1.Width)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "ImpFol", ImpFol.Text)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "ImpHyp", ImpHyp.Checked)
        ' This value name is ImpTri even though it holds ImpGrp's text, so whatever reads it must
        ' use the same name.
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "ImpTri", ImpGrp.Text)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "ImpUpd", ImpUpd.Checked)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "ExpChd", ExpChd.Checked)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "ExpChp", ExpChp.Checked)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "ExpChl", ExpChl.Checked)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "ExpNum", ExpNum.Checked)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "LabSiz", RevSiz.Text)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "RevSpl", RevSpl.Panel1.Height)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "ZomBuf", RevZom.Text)
        ' The selected tab is saved by control name, so renaming a tab page breaks its restore.
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "TabPag", TabCon.SelectedTab.Name)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "TrnSmt", TrnSmt)

    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Close raises FormClosing, so closing with Escape still saves the settings.
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

End Class
