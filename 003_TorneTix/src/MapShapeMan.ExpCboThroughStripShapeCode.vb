' Lets the user pick which model-space objects to export, lay out their data columns, and handle
' the review and translation tabs. ExpCbo_SelectedIndexChanged groups model-space objects into
' ExpDic by group name, layer group or object type, and shows each collection in ExpLst and
' ExpGrd. ExpCol_Click then needs ExpDic filled. It refreshes ExpDat and builds ExpTre with each
' collection's data-table columns, property columns and extra tables. GroupToTable and
' StripShapeCode tie a collection name to an ExpDat table by removing the parenthesised shape
' code. The remaining handlers pass RevGrd or TrnGrd to SupExtDataGrid routines or fill folder and
' file lists.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.LayerManager
Imports Autodesk.AutoCAD.Runtime

Imports System.Data.DataTable
Imports System.Data.DataColumn

Imports DotNetSupp

Partial Public Class MapShapeMan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds ExpLst, ExpDic and ExpGrd from scratch each time the selection changes, so earlier
    ''' collections are discarded. Combo text that matches none of the three cases leaves all three
    ''' empty.
    ''' </summary>
    Private Sub ExpCbo_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ExpCbo.SelectedIndexChanged

        ExpLst.Items.Clear()

        Select Case ExpCbo.Text

            Case "Group Name"

                Using AcTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                    'get group dictionary within current drawing
                    Dim AcGrpId As ObjectId = ActDbs.GroupDictionaryId
                    Dim AcGrpDic As DBDictionary = AcGrpId.GetObject(OpenMode.ForRead)
                    ' Walks every entry of the drawing's group dictionary inside the transaction
                    ' so each Group can be opened for read.
                    For Each AcDicEnt As DBDictionaryEntry In AcGrpDic
                        Dim AcGrpObj As Group = AcDicEnt.Value.GetObject(OpenMode.ForRead)
                        ' With ExpNum checked, only names holding both "(" and ")" are kept; their
                        ' order is not tested.
                        If ExpNum.Checked Then
                            If AcGrpObj.Name.Contains("(") AndAlso AcGrpObj.Name.Contains(")") Then
                                ExpLst.Items.Add(AcGrpObj.Name, True)
                            End If
                        Else
                            ExpLst.Items.Add(AcGrpObj.Name, True)
                        End If
                    Next

                    'add to list and dictionary collection
                    ExpDic.Clear()
                    ' Keys are read back from the checked entries of ExpLst rather than from the
                    ' loop above, so ExpDic follows what the list holds.
                    For Each AcGrpNam As String In CheckedStrings(ExpLst)
                        Dim AcGrpObj As Group = GroupByName(AcGrpNam)
                        ExpDic.Add(AcGrpNam, ObjectIds(AcGrpObj))
                    Next

                    AcTrn.Commit()
                End Using

            Case "Layer Group"

                ' Start time kept so the closing echo can report the elapsed scan time.
                Dim ExpTii As Date = Now
                EchoString(ActEdt, "DS> Scanning Model Space Objects ... ", False)
                ' DoEvents lets the prompt appear before the scan, which may be long, blocks the
                ' form.
                DoEvents()

                Using AcTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim AcBtr As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForRead)

                    Dim AcLayFils As LayerFilterCollection
                    AcLayFils = ActDbs.LayerFilters.Root.NestedFilters

                    ' AcLayHshTbl maps each layer group name to its layer ids. AcLayIdsAll is the
                    ' union of all those ids, used to reject entities quickly before the per-group
                    ' search.
                    Dim AcLayHshTbl As New Dictionary(Of String, List(Of ObjectId))
                    Dim AcLayIdsAll As New List(Of ObjectId)

                    Dim AcLayGrpIds As List(Of ObjectId)

                    ' Only the direct children of the root layer filter are visited; groups nested
                    ' deeper are not scanned.
                    For Each AcLayFil As LayerFilter In AcLayFils
                        ' The Root layer filter has a name, but if it is an "id" layer
                        ' filter than it contains an implicitly or explicitly named group
                        If AcLayFil.IsIdFilter = True Then
                            Dim AcLayGrp As LayerGroup = Nothing
                            If ExpNum.Checked Then
                                If AcLayFil.Name.Contains("(") AndAlso AcLayFil.Name.Contains(")") Then
                                    ' An id filter is cast to LayerGroup so its LayerIds can be
                                    ' read.
                                    AcLayGrp = CType(AcLayFil, LayerGroup)
                                End If
                            Else
                                AcLayGrp = CType(AcLayFil, LayerGroup)
                            End If

                            'add layer group to dictionary
                            If (AcLayGrp IsNot Nothing) Then
                                AcLayGrpIds = New List(Of ObjectId)
                                For Each AcLayObjId As ObjectId In AcLayGrp.LayerIds
                                    AcLayGrpIds.Add(AcLayObjId)
                                Next
                                ' A group name seen twice has its layer ids merged into one list
                                ' instead of raising on a duplicate key.
                                If AcLayHshTbl.ContainsKey(AcLayGrp.Name) = False Then
                                    AcLayHshTbl.Add(AcLayGrp.Name, AcLayGrpIds)
                                Else
                                    AcLayHshTbl.Item(AcLayGrp.Name).AddRange(AcLayGrpIds)
                                End If
                                ' AcLayIdsAll may hold the same id more than once; it is only used
                                ' with Contains, so repeats do no harm.
                                AcLayIdsAll.AddRange(AcLayGrpIds)
                            End If
                        End If
                    Next

                    ' Every kept group is listed, even one whose layers hold no model-space
                    ' entity. Such a group never gets an ExpDic entry and so never appears in the
                    ' grid.
                    For Each AcLayDicEnt As KeyValuePair(Of String, List(Of ObjectId)) In AcLayHshTbl
                        ExpLst.Items.Add(AcLayDicEnt.Key, True)
                    Next

                    'add to ocm and dictionary collection
                    ExpDic.Clear()
                    ' An entity whose layer belongs to several groups is added to each of them.
                    ' For example, layer L in groups A and B puts the entity in both ExpDic("A")
                    ' and ExpDic("B").
                    For Each AcBtrObjId As ObjectId In AcBtr
                        Dim AcEntity As Entity = AcBtrObjId.GetObject(OpenMode.ForRead)
                        If AcLayIdsAll.Contains(AcEntity.LayerId) Then
                            For Each AcLayDicEnt As KeyValuePair(Of String, List(Of ObjectId)) In AcLayHshTbl
                                If AcLayDicEnt.Value.Contains(AcEntity.LayerId) Then
                                    If ExpDic.ContainsKey(AcLayDicEnt.Key) = False Then
                                        ExpDic.Add(AcLayDicEnt.Key, New List(Of ObjectId))
                                    End If
                                    ExpDic.Item(AcLayDicEnt.Key).Add(AcBtrObjId)
                                End If
                            Next
                        End If
                    Next

                    AcTrn.Commit()
                End Using

                ' The same prompt is echoed again with the elapsed time, formatted as "0.0000
                ' Seconds".
                EchoString(ActEdt, "DS> Scanning Model Space Objects ... " & (Now.Subtract(ExpTii).TotalSeconds.ToString("0.0000 Seconds")), True)
                DoEvents()

            Case "Object Type"

                ExpDic.Clear()
                Dim ExpTii As Date = Now
                ' A SortedDictionary keeps the class names in order, so the collections are added
                ' in class-name order.
                Dim ExpDix As New SortedDictionary(Of String, List(Of ObjectId))
                EchoString(ActEdt, "DS> Scanning Model Space Objects ... ", False)
                DoEvents()

                Using AcTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim AcBtr As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForRead)
                    For Each AcObjId As ObjectId In AcBtr
                        ' ObjectClass.Name gives the runtime class name from the id alone, without
                        ' opening the object.
                        Dim AcEntName As String = AcObjId.ObjectClass.Name
                        If ExpDix.ContainsKey(AcEntName) = False Then
                            ExpDix.Add(AcEntName, New List(Of ObjectId)(New ObjectId() {AcObjId}))
                        Else
                            ExpDix.Item(AcEntName).Add(AcObjId)
                        End If
                    Next
                    AcTrn.Commit()
                End Using

                For Each AcDicEnt As KeyValuePair(Of String, List(Of ObjectId)) In ExpDix
                    ' The label is the DXF name from DxfNameDict plus the TypeByClass code as two
                    ' digits. A type of 3 gives "Name (03)", and StripShapeCode later removes that
                    ' "(03)" part again.
                    Dim ObjNam As String = ExtProperties.DxfNameDict.Item(AcDicEnt.Key) &
                         " (" & TypeByClass(AcDicEnt.Key).ToString("00") & ")"
                    Dim ObjIds As List(Of ObjectId) = AcDicEnt.Value
                    ExpLst.Items.Add(ObjNam, True)
                    ExpDic.Add(ObjNam, ObjIds)
                Next

                ' ExpDix is only a staging map; ExpDic now holds the same id lists under their
                ' display labels.
                ExpDix.Clear()
                EchoString(ActEdt, "DS> Scanning Model Space Objects ... " & Now.Subtract(ExpTii).TotalSeconds.ToString("0.0000 Seconds"), True)
                DoEvents()

        End Select

        ' The grid shows one row per collection with its object count, then is sorted on the name
        ' column.
        ExpGrd.Rows.Clear()
        If ExpDic.Count > 0 Then
            For Each AcDicItm As KeyValuePair(Of String, List(Of ObjectId)) In ExpDic
                ExpGrd.Rows.Add(AcDicItm.Key, AcDicItm.Value.Count)
            Next
        End If
        ExpGrd.CurrentCell = Nothing ' remove highlighting on column header
        SupExtDataGrid.Sort(ExpGrd, 0, "A")

    End Sub

    ''' <summary>
    ''' Builds ExpTre from ExpDic. A root node is named after the drawing. Under it, each collection
    ''' gets an "Object Data" branch, an "Object Properties" branch and any extra tables. ExpDic
    ''' must first be filled by ExpCbo_SelectedIndexChanged.
    ''' </summary>
    Private Sub ExpCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ExpCol.Click

        'list objects for export

        If ExpDic.Count > 0 Then

            Using AcTrn As Transaction = ActDbs.TransactionManager.StartTransaction

                Dim ExpTii As Date = Now
                EchoString(ActEdt, "DS> Obtaining Extended Data & Properties ... ", False)
                DoEvents()

                ' ExpDat is refreshed here because GroupToTable, called below, searches its
                ' tables, and the extra-table section reads columns from it.
                ExpDat = EntityData.GetDataSet(New List(Of ObjectId))

                With ExpTre
                    .Nodes.Clear()
                    ' Layout is suspended while nodes are added in bulk and resumed once the tree
                    ' is complete.
                    .SuspendLayout()

                    Dim AcTrnNod As TreeNode = .Nodes.Add(DwgName(ActEdt).Replace(".dwg", ""))
                    TreeViewExt.HideCheckBox(AcTrnNod)
                    Dim AcObjTyp As New Dictionary(Of String, String)
                    ' Table names matched to a collection are removed from AcTblNam; whatever
                    ' remains decides whether the extra-table section runs.
                    Dim AcTblNam As List(Of String) = EntityData.TableList(ObjectId.Null)

                    For Each ExpDicItm As KeyValuePair(Of String, List(Of ObjectId)) In ExpDic

                        Dim AcHndExp As Boolean = False

                        Dim ExpKee As String = ExpDicItm.Key
                        Dim ExpVal As List(Of ObjectId) = ExpDicItm.Value

                        ' The node's Name is the collection key so that Nodes.Find can locate it
                        ' later. The "_DATA", "_PROP" and "_XTRA" suffixes on child names are what
                        ' ExpTre_NodeMouseClick tests for.
                        Dim AcExpNod As TreeNode = AcTrnNod.Nodes.Add(ExpKee, ExpKee)
                        TreeViewExt.HideCheckBox(AcExpNod)
                        ' An empty collection records no class. Only the first object's class is
                        ' recorded.
                        If ExpVal.Count > 0 Then AcObjTyp.Add(AcExpNod.Name, ExpVal.Item(0).ObjectClass.Name)

                        Dim AcGdaNod As TreeNode = AcExpNod.Nodes.Add(ExpKee & "_DATA", "Object Data")
                        TreeViewExt.HideCheckBox(AcGdaNod)
                        ' GroupToTable returns "" when the collection has no matching ExpDat
                        ' table; that case takes the error branch below.
                        Dim AcGdaNam As String = GroupToTable(ExpKee)

                        If GenStrings.IsValid(AcGdaNam) Then
                            AcTblNam.Remove(AcGdaNam)
                            Dim AcGdaTbl As DataTable = EntityData.GetDataTable(AcGdaNam, ExpVal, False)
                            For Each AcGdaCol As DataColumn In AcGdaTbl.Columns
                                ' AcHndExp records that the data table already has a HANDLE
                                ' column, so the property HANDLE column is left out to avoid
                                ' showing it twice.
                                If AcGdaCol.ColumnName.ToUpper.Equals("HANDLE") Then AcHndExp = True
                                Dim AcGdaCdm As TreeNode = AcGdaNod.Nodes.Add(ExpKee & "_DATA_" & AcGdaCol.ColumnName, AcGdaCol.ColumnName)
                                ' A FeatId column is left unchecked; every other data column takes
                                ' its checked state from ExpChd.
                                If AcGdaCol.ColumnName.Equals("FeatId") = False Then AcGdaCdm.Checked = ExpChd.Checked
                            Next
                        Else
                            'extended data table for shape type does not exist
                            EchoString(ActEdt, "DS> Error: Collection [" & ExpKee & "] Does Not Match Any Collection !!!", True)
                            DoEvents()
                        End If

                        'build object property collection list
                        Dim AcPrpNod As TreeNode = AcExpNod.Nodes.Add(ExpKee & "_PROP", "Object Properties")
                        TreeViewExt.HideCheckBox(AcPrpNod)
                        Dim AcPrpDat As DataSet = ExtProperties.GetDataSet(ExpVal)
                        ' Exactly one property table means the collection holds one object type.
                        ' Zero or several tables take the error branch, which lists each table
                        ' name indented by nine spaces.
                        If AcPrpDat.Tables.Count = 1 Then
                            For Each AcPrpTbl As DataTable In AcPrpDat.Tables
                                For Each AcPrpCol As DataColumn In AcPrpTbl.Columns
                                    Dim AcPrpChd As Boolean = True
                                    If AcPrpCol.ColumnName.ToUpper.Equals("HANDLE") Then
                                        If AcHndExp Then AcPrpChd = False
                                    End If
                                    If AcPrpChd Then
                                        Dim AcPrpCdm As TreeNode = AcPrpNod.Nodes.Add(ExpKee & "_PROP_" & AcPrpCol.ColumnName, AcPrpCol.ColumnName)
                                        AcPrpCdm.Checked = ExpChp.Checked
                                    End If
                                Next

                            Next
                        Else
                            EchoString(ActEdt, "DS> Error: Collection [" & ExpKee & "] Contains Multiple Object Types !!!", True)
                            DoEvents()
                            For Each AcPrpTbl As DataTable In AcPrpDat.Tables
                                EchoString(ActEdt, StrDup(9, " ") & AcPrpTbl.TableName, True)
                            Next
                        End If

                    Next

                    'check token property for list of shared properties
                    Dim AcTokLst As New List(Of String)
                    ' Tables whose description contains "NOT FOR EXPORT", in any case, are
                    ' collected by upper-cased key and skipped in the extra-table section.
                    Dim AcTokDic As Dictionary(Of String, String) = EntityData.GetDescriptions
                    For Each AcTokEnt As KeyValuePair(Of String, String) In AcTokDic
                        If AcTokEnt.Value.ToUpper.Contains("NOT FOR EXPORT") Then
                            GenStrings.CheckAdd(AcTokLst, AcTokEnt.Key.ToUpper)
                        End If
                    Next

                    'add extended data tables that do not belong to a shape code -- user extra data
                    If AcTblNam.Count > 0 Then
                        For Each ExpDicItm As KeyValuePair(Of String, List(Of ObjectId)) In ExpDic
                            Dim ExpTblLst As List(Of String) = EntityData.PropDataTables(ExpDicItm.Value)
                            ' The collection's own table, already shown under Object Data, is
                            ' removed so only extra tables are added.
                            ExpTblLst.Remove(StripShapeCode(GroupToTable(ExpDicItm.Key)))
                            If ExpTblLst.Count > 0 Then
                                For Each AcExpTblNam As String In ExpTblLst
                                    If AcTokLst.Contains(AcExpTblNam) = False Then
                                        Dim AcExpTbl As DataTable = ExpDat.Tables.Item(AcExpTblNam)
                                        ' Finds the collection's node by the key given to it
                                        ' earlier; the search is not recursive.
                                        Dim AcExpNod() As TreeNode = AcTrnNod.Nodes.Find(ExpDicItm.Key, False)
                                        ' The display text drops the first three characters of the
                                        ' table name, the same prefix length GroupToTable skips
                                        ' when matching.
                                        Dim AcExpNdm As TreeNode = AcExpNod(0).Nodes.Add(ExpDicItm.Key & "_XTRA", AcExpTblNam.Substring(3))
                                        TreeViewExt.HideCheckBox(AcExpNdm)
                                        For Each AcExpCol As DataColumn In AcExpTbl.Columns
                                            If AcExpCol.ColumnName.ToUpper.Equals("HANDLE") = False Then
                                                ' Each extra column node is keyed by collection,
                                                ' table and column names joined together, and tagged
                                                ' with the column's data type. HANDLE columns are
                                                ' excluded.
                                                Dim AcXtrChd As TreeNode = AcExpNdm.Nodes.Add(ExpDicItm.Key & AcExpTblNam & AcExpCol.ColumnName, AcExpCol.ColumnName)
                                                AcXtrChd.Checked = ExpChl.Checked
                                                AcXtrChd.Tag = AcExpCol.DataType
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        Next
                    End If

                    .ResumeLayout()
                    ' The drawing root is expanded and scrolled into view so the collections show
                    ' at once.
                    .Nodes.Item(0).Expand()
                    .Nodes.Item(0).EnsureVisible()
                    EchoString(ActEdt, "DS> Obtaining Extended Data & Properties ... " & (Now.Subtract(ExpTii).TotalSeconds.ToString("0.0000 Seconds")), True)
                    DoEvents()

                End With

                'finished with this transaction
                AcTrn.Commit()

            End Using

        Else

            ' Shown when no collection has been built yet.
            MsgBox("No Process Objects Collected")

        End If

    End Sub

    ''' <summary>
    ''' Folder picker starts at the drawing's folder and shows that path as its description. The
    ''' second ShowNewFolderButton assignment wins, so the button is enabled. ExpFol.Text changes
    ''' only on OK.
    ''' </summary>
    Private Sub ExpFol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ExpSel.Click

        Using BroFil As New FolderBrowserDialog
            With BroFil
                .Description = "Select Folder"
                .ShowNewFolderButton = False
                .RootFolder = Environment.SpecialFolder.MyComputer
                .SelectedPath = DwgPath(ActEdt)
                .Description = .SelectedPath
                .ShowNewFolderButton = True
                Dim BroShw As DialogResult = .ShowDialog(Me)
                If BroShw = Windows.Forms.DialogResult.OK Then
                    ExpFol.Text = .SelectedPath
                End If
            End With
        End Using

    End Sub

    Private Sub ExpSrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ExpSrt.Click

        ExpTre.Sort()

    End Sub

    Private Sub ExpTre_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) _
    Handles ExpTre.NodeMouseClick

        Dim ConExp As Boolean = False
        ' The node under the cursor is kept in ExpNod, a form field, so it outlives this handler.
        ExpNod = ExpTre.GetNodeAt(ExpTre.PointToClient(Cursor.Position))

        If ExpNod IsNot Nothing Then
            ' Only nodes whose names contain DATA, PROP or XTRA open the menu. The test is a
            ' substring match, so a collection key holding one of these words matches as well.
            For Each AcCntxt As String In New String() {"DATA", "PROP", "XTRA"}
                If ExpNod.Name.Contains(AcCntxt) Then ConExp = True
            Next
            If ConExp Then
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    ConMnu.Show()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Like the output handlers below, this passes the review grid RevGrd to a single
    ''' SupExtDataGrid routine.
    ''' </summary>
    Private Sub RevCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RevCpy.Click

        SupExtDataGrid.SendToClipboard(RevGrd)

    End Sub

    ''' <summary>
    ''' On OK, RevDir is set and RevFil is refilled with the base names of the .shp files directly
    ''' in that folder, without subfolders. DwgVue is then cleared. Cancelling changes nothing.
    ''' </summary>
    Private Sub RevFol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RevFol.Click

        Using BroFil As New FolderBrowserDialog
            With BroFil
                .Description = "Select Folder"
                .ShowNewFolderButton = False
                .RootFolder = Environment.SpecialFolder.MyComputer
                .SelectedPath = DwgPath(ActEdt)
                .Description = .SelectedPath
                Dim BroShw As DialogResult = .ShowDialog(Me)
                If BroShw = Windows.Forms.DialogResult.OK Then
                    RevDir = .SelectedPath
                    'get selected folder's shape file collection and update combo box
                    Dim RevLst As New List(Of String)(IO.Directory.GetFiles(RevDir, "*.shp"))
                    RevFil.Items.Clear()
                    For Each AcFilNam As String In RevLst
                        Dim AcFilStr As String = IO.Path.GetFileNameWithoutExtension(AcFilNam)
                        RevFil.Items.Add(AcFilStr)
                    Next
                    RevFil.Sorted = True
                    ClearAll(DwgVue)
                End If
            End With
        End Using

    End Sub

    Private Sub RevSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RevSav.Click

        SupExtDataGrid.SendToFile(RevGrd)

    End Sub

    Private Sub RevPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RevPrt.Click

        SupExtDataGrid.SendToBrowser(RevGrd)

    End Sub

    Private Sub RevTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RevTbl.Click

        SupExtDataGrid.SendToTable(RevGrd)

    End Sub

    Private Sub RevExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RevExl.Click

        SupExtDataGrid.SendToExcel(RevGrd, True)

    End Sub

    Private Sub RevWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RevWrd.Click

        SupExtDataGrid.SendToWord(RevGrd, True)

    End Sub

    Private Sub VueReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        RedrawAll(DwgVue)

    End Sub

    Private Sub VueExt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Column 0 of each TrnGrd row is the key and column 1 the value. Column 0 must hold distinct
    ''' values, because Dictionary.Add raises on a repeated key.
    ''' </summary>
    Private Function TranslateDict() As Dictionary(Of String, String)

        Dim SrcDic As New Dictionary(Of String, String)
        For TrnRow As Integer = 0 To TrnGrd.RowCount - 1
            SrcDic.Add(TrnGrd.Item(0, TrnRow).Value, TrnGrd.Item(1, TrnRow).Value)
        Next
        Return SrcDic

    End Function

    Private Sub TrnLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles TrnLod.Click

        ' The result of FileLoad is kept in TrnSmt.
        TrnSmt = SupExtDataGrid.FileLoad(TrnGrd, "Shapefile Manager Translations (*.smt)", "")

    End Sub

    Private Sub TrnSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles TrnSav.Click

        SupExtDataGrid.FileSave(TrnGrd, "Shapefile Manager Translations (*.smt)")

    End Sub


    Private Sub TrnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles TrnAdd.Click

        SupExtDataGrid.RowAdd(TrnGrd)

    End Sub

    Private Sub TrnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles TrnDel.Click

        SupExtDataGrid.RowDelete(TrnGrd)

    End Sub

    ''' <summary>
    ''' Returns a fixed list of nine object type names through the function-name variable.
    ''' </summary>
    Private Function BuildDrawCodes() As List(Of String)

        BuildDrawCodes = New List(Of String)

        BuildDrawCodes.AddRange(New String() {"CogoPoint", "MultiLine", "Parcel", "Point",
            "Polyline2d", "Polyline3d", "Spline"})

        BuildDrawCodes.AddRange(New String() {"Alignment", "FeatureLine"})

    End Function

    ''' <summary>
    ''' Two passes. First, the ExpDic key matching GrpNam, ignoring case, is stripped of its shape
    ''' code. Then the first ExpDat table whose upper-cased name, minus its first three characters,
    ''' equals that text is chosen. For example, key "Roads (03)" gives "Roads", and a table
    ''' "xyzRoads" gives "ROADS", so the function returns "XYZROADS". The result is always upper
    ''' case, or "" if nothing matches.
    ''' </summary>
    Private Function GroupToTable(ByVal GrpNam As String) As String

        'get the extended data table for a given group name 

        GroupToTable = ""

        Dim GrpTblNam As String = ""
        For Each GrpNamDic As KeyValuePair(Of String, List(Of ObjectId)) In ExpDic
            If GrpNamDic.Key.ToUpper = GrpNam.ToUpper Then
                GrpTblNam = StripShapeCode(GrpNamDic.Key)
                Exit For
            End If
        Next

        For Each GrpObjTbl As DataTable In ExpDat.Tables
            Dim GrpTblSub As String = GrpObjTbl.TableName.ToUpper.Substring(3)
            If GrpTblSub.Equals(GrpTblNam.ToUpper) Then
                GroupToTable = GrpObjTbl.TableName.ToUpper
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Maps a numeric code to an object type name. Codes 2, 4, 12 and 14 have their own empty cases
    ''' and return "", as any unlisted code does.
    ''' </summary>
    Private Function ObjectType(ByVal FilTyp As Integer) As String

        ObjectType = ""

        Select Case FilTyp
            Case 1
                ObjectType = "Point"
            Case 3
                ObjectType = "Polyline2d"
            Case 5
                ObjectType = "Polyline2d"
            Case 11
                ObjectType = "CogoPoint"
            Case 13
                ObjectType = "FeatureLine"
            Case 15
                ObjectType = "FeatureLine"
            Case 2
            Case 4
            Case 12
            Case 14
        End Select

    End Function

    ''' <summary>
    ''' Returns a one-item list holding the property-side name for an object type name; names
    ''' without a mapping pass through unchanged.
    ''' </summary>
    Private Function PropCodes(ByVal SrcStr As String) As List(Of String)

        PropCodes = New List(Of String)

        Select Case SrcStr
            Case "CogoPoint"
                PropCodes.Add("Cogo Point")
            Case "FeatureLine"
                PropCodes.Add("Feature Line")
            Case "MultiLine"
                PropCodes.Add("MLine")
            Case "Polyline2d"
                PropCodes.Add("Polyline")
            Case "Polyline3d"
                PropCodes.Add("Polyline (3D)")
            Case Else
                PropCodes.Add(SrcStr)
        End Select

    End Function

    ''' <summary>
    ''' Removes the text between "(" and ")" as found by Extract, together with the parentheses,
    ''' then trims. If Extract yields "03" for "Roads (03)", the result is "Roads".
    ''' </summary>
    Private Function StripShapeCode(ByVal ChkStr As String) As String

        Dim ShpCod As String = Extract(ChkStr, "(", ")")
        Dim SrcStr As String = "(" & ShpCod & ")"

        Return ChkStr.Replace(SrcStr, "").Trim

    End Function

End Class
