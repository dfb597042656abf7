' Exports the Civil 3D parcels of one chosen site as polylines that carry Map 3D object data.
' Picking a site fills ParDic with each parcel's info and lists the parcels. Selecting parcels
' rebuilds the field list from five basic fields plus every extended-data key those parcels carry.
' Accept rebuilds the object data table named in TblNam from the chosen fields, prepares the
' target layer, then appends each single-loop parcel's stored polyline with one record attached,
' all in one transaction. IsInit stops the field list being rebuilt during bulk selection changes,
' and the layer-emptying option is kept in the registry between sessions.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports DotNetSupp
Public Class ParObjData

    ''' <summary>
    ''' IsInit starts True and makes ParLst_SelectedIndexChanged do nothing; it is raised again
    ''' around bulk selection changes. LayOid stays null until LayerPrepare runs, so Accept calls
    ''' LayerPrepare before it assigns any polyline layer.
    ''' </summary>
    Dim IsInit As Boolean = True, PlnLst As New List(Of ObjectId), LayOid As ObjectId = ObjectId.Null
    ''' <summary>
    ''' ParDic maps each parcel name of the chosen site to its gathered info; the items in ParLst
    ''' are its keys, so a lookup by selected text finds an entry. ObjKey names both the registry
    ''' section for saved options and the help topic.
    ''' </summary>
    Dim ParDic As New Dictionary(Of String, Parcels.ParcelInfo), ObjKey As String = "ParObjDat"


    ''' <summary>
    ''' The first tab exports the selected parcels, and the second only prepares the layer. Each
    ''' branch works in one transaction committed at the end, so entities and records are added
    ''' together or not at all.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If TabCon.SelectedIndex = 0 Then
            If ParLst.SelectedItems.Count > 0 Then
                Using acTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim acBlkTblRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                    Dim mapApp As Autodesk.Gis.Map.MapApplication = Autodesk.Gis.Map.HostMapApplicationServices.Application

                    Dim odTab As Specialized.StringCollection = mapApp.ActiveProject.ODTables.GetTableNames
                    ' An existing table with the same name is dropped, so the field definitions
                    ' built below replace it instead of clashing with it.
                    If mapApp.ActiveProject.ODTables.IsTableDefined(TblNam.Text) Then
                        mapApp.ActiveProject.ODTables.RemoveTable(TblNam.Text)
                    End If
                    Dim odFdfs As Autodesk.Gis.Map.ObjectData.FieldDefinitions = mapApp.ActiveProject.MapUtility.NewODFieldDefinitions

                    ' Keys are case-insensitive, so extended-data names that differ only in letter
                    ' case merge. Values come from every parcel in ParDic, not only the selected
                    ' ones, so field typing sees the whole site.
                    Dim hedDic As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)

                    For Each fldKvp As KeyValuePair(Of String, Parcels.ParcelInfo) In ParDic
                        For Each extKvp As KeyValuePair(Of String, String) In fldKvp.Value.ExtDat
                            ' Example: ExtDat {Zone: R1} then {zone: C2}. The first adds key Zone
                            ' with the list from GenStrings.ToList("R1", ","). The second looks up
                            ' ZONE, which matches Zone under the comparer, and appends C2 as it
                            ' is.
                            If hedDic.ContainsKey(extKvp.Key.ToUpper) Then
                                Dim iLst As List(Of String) = hedDic(extKvp.Key.ToUpper)
                                iLst.Add(extKvp.Value)
                                hedDic(extKvp.Key.ToUpper) = iLst
                            Else
                                hedDic.Add(extKvp.Key, GenStrings.ToList(extKvp.Value, ","))
                            End If
                        Next
                    Next
                    ' FieldAnalyze gives a type code per field from the gathered values; below, N
                    ' maps to Integer, F to Real and anything else to Character.
                    Dim extFld As List(Of GenDataTable.DataField) = GenDataTable.FieldAnalyze(hedDic)

                    ' Idx is the next column position, so columns follow the order of the selected
                    ' fields in FldLst; selecting Basics|Name, Basics|Area and Zone gives
                    ' positions 0, 1 and 2.
                    Dim Idx As Integer = 0
                    For Each fldNam As String In FldLst.SelectedItems
                        If fldNam = "Basics|Site" Then
                            Call odFdfs.AddColumn(
                                Autodesk.Gis.Map.ObjectData.FieldDefinition.Create(
                                    "Site", "Parcel Site", Autodesk.Gis.Map.Constants.DataType.Character), Idx) : Idx += 1
                        ElseIf fldNam = "Basics|Name" Then
                            Call odFdfs.AddColumn(
                                Autodesk.Gis.Map.ObjectData.FieldDefinition.Create(
                                    "Name", "Parcel Name", Autodesk.Gis.Map.Constants.DataType.Character), Idx) : Idx += 1
                        ElseIf fldNam = "Basics|Area" Then
                            Call odFdfs.AddColumn(
                                Autodesk.Gis.Map.ObjectData.FieldDefinition.Create(
                                    "Area", "Parcel Area", Autodesk.Gis.Map.Constants.DataType.Real), Idx) : Idx += 1
                        ElseIf fldNam = "Basics|Perimeter" Then
                            Call odFdfs.AddColumn(
                                Autodesk.Gis.Map.ObjectData.FieldDefinition.Create(
                                    "Perimeter", "Parcel Perimeter", Autodesk.Gis.Map.Constants.DataType.Real), Idx) : Idx += 1
                        ElseIf fldNam = "Basics|Centroid" Then
                            Call odFdfs.AddColumn(
                                Autodesk.Gis.Map.ObjectData.FieldDefinition.Create(
                                    "Centroid", "Parcel Centroid", Autodesk.Gis.Map.Constants.DataType.Point), Idx) : Idx += 1
                        ElseIf hedDic.Count > 0 AndAlso Not FldLst.SelectedItems.Contains("Basics|" & fldNam) Then
                            For Each fldObj As GenDataTable.DataField In extFld
                                If fldObj.FldNam = fldNam Then
                                    Select Case fldObj.FldTyp
                                        Case "N"
                                            Call odFdfs.AddColumn(
                                                Autodesk.Gis.Map.ObjectData.FieldDefinition.Create(
                                                    fldNam, fldNam, Autodesk.Gis.Map.Constants.DataType.Integer), Idx) : Idx += 1
                                        Case "F"
                                            Call odFdfs.AddColumn(
                                                Autodesk.Gis.Map.ObjectData.FieldDefinition.Create(
                                                    fldNam, fldNam, Autodesk.Gis.Map.Constants.DataType.Real), Idx) : Idx += 1
                                        Case Else
                                            Call odFdfs.AddColumn(
                                                Autodesk.Gis.Map.ObjectData.FieldDefinition.Create(
                                                    fldNam, fldNam, Autodesk.Gis.Map.Constants.DataType.Character), Idx) : Idx += 1
                                    End Select
                                End If
                            Next
                        End If
                    Next

                    ' The table is registered with the layer name as its description, then fetched
                    ' back by name to create and attach records.
                    Call mapApp.ActiveProject.ODTables.Add(TblNam.Text, odFdfs, LayLst.Text, True)
                    Dim odTabWrk As Autodesk.Gis.Map.ObjectData.Table = mapApp.ActiveProject.ODTables(TblNam.Text)

                    ' LayerPrepare must run before the loop: it sets LayOid and, when emptying is
                    ' on, erases what is already on the layer, which would otherwise include the
                    ' polylines added below. Its ObjectId.GetObject calls rely on this open
                    ' transaction.
                    Call LayerPrepare()
                    For i As Integer = 0 To ParLst.SelectedItems.Count - 1
                        Dim seltxt As String = ParLst.SelectedItems(i)
                        Dim parcelInfo As Parcels.ParcelInfo = ParDic(seltxt)
                        Dim parcel As Autodesk.Civil.DatabaseServices.Parcel = acTrans.GetObject(parcelInfo.ObjOid, OpenMode.ForRead)
                        ' ParcelLoops is read by late binding on the COM object, so a wrong member
                        ' name fails only at run time.
                        Dim acObj As Object = parcel.AcadObject
                        ' Only parcels with exactly one loop are exported, since one stored
                        ' polyline stands for the whole parcel; others are reported on the command
                        ' line and skipped.
                        If acObj.ParcelLoops.Count = 1 Then
                            ' The polyline was built when the site's parcel data was gathered and
                            ' is only placed into model space here, on the prepared layer.
                            Dim oPly As Polyline = parcelInfo.PlnObj
                            oPly.LayerId = LayOid
                            Call acBlkTblRec.AppendEntity(oPly)
                            Call acTrans.AddNewlyCreatedDBObject(oPly, True)

                            Dim odRec As Autodesk.Gis.Map.ObjectData.Record = Autodesk.Gis.Map.ObjectData.Record.Create
                            ' InitRecord shapes the record to the table's columns with default
                            ' values; a column not assigned below keeps its default.
                            Call odTabWrk.InitRecord(odRec)
                            For j As Integer = 0 To odRec.Count - 1
                                ' Record item j and definition j line up because both follow the
                                ' column order built above, so the switch on the column name picks
                                ' the value source.
                                Dim odCol As Autodesk.Gis.Map.ObjectData.FieldDefinition = odFdfs.Item(j)
                                Dim odVal As Autodesk.Gis.Map.Utilities.MapValue = odRec.Item(j)
                                Select Case odCol.Name
                                    Case "Area"
                                        Call odVal.Assign(parcel.Area)
                                    Case "Centroid"
                                        Call odVal.Assign(parcel.Centroid)
                                    Case "Name"
                                        Call odVal.Assign(parcel.Name)
                                    Case "Perimeter"
                                        Call odVal.Assign(parcel.Length2D)
                                    Case "Site"
                                        Call odVal.Assign(parcelInfo.SitNam)
                                    Case Else
                                        ' Extended columns receive the parcel's raw string; a
                                        ' parcel lacking the key leaves the default in place.
                                        If parcelInfo.ExtDat.ContainsKey(odCol.Name) Then Call odVal.Assign(parcelInfo.ExtDat(odCol.Name))
                                End Select
                            Next
                            ' The record is attached to the polyline's id, which exists only after
                            ' AppendEntity.
                            Call odTabWrk.AddRecord(odRec, oPly.ObjectId)
                        Else
                            Call EchoString(ActEdt, "DS> Error: Parcel (" & parcel.Name & ") Contain Multiple Loops !!!", True)
                        End If
                    Next

                    Call acTrans.Commit()
                End Using
                ' The form closes only after the commit; an exception inside the Using block
                ' disposes the transaction uncommitted, which rolls it back and skips the close.
                Me.Close()
            Else
                Call MsgBox("No Parcels Selected", MsgBoxStyle.Exclamation)
            End If
        ElseIf TabCon.SelectedIndex = 1 Then
            If PlnLst.Count > 0 Then
                Using acTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim acBlkTblRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                    Dim mapApp As Autodesk.Gis.Map.MapApplication = Autodesk.Gis.Map.HostMapApplicationServices.Application

                    ' LayerPrepare runs inside this transaction, and its erase persists only
                    ' because of the commit that follows.
                    Call LayerPrepare()

                    acTrans.Commit()
                End Using
            Else
                Call MsgBox("No Polylines Selected", MsgBoxStyle.Exclamation)
            End If
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub FldAll_Click(sender As Object, e As EventArgs) Handles FldAll.Click
        For i As Integer = 0 To FldLst.Items.Count - 1
            Call FldLst.SetSelected(i, True)
        Next
    End Sub

    Private Sub FldNon_Click(sender As Object, e As EventArgs) Handles FldNon.Click
        For i As Integer = 0 To FldLst.Items.Count - 1
            Call FldLst.SetSelected(i, False)
        Next
    End Sub

    ''' <summary>
    ''' The layer-emptying choice is saved on every close, including Escape and Cancel, and read
    ''' back in MainForm_Load.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "LayEmp", LayEmp.Checked)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Works only because MainForm_Load sets KeyPreview, which lets the form see keys before
        ' its controls do.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' Setting SrcSit.SelectedIndex raises SrcSit_SelectedIndexChanged, which loads parcels and
    ''' fields before IsInit is cleared at the end here.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then Call SetDark(Me, AppUseBlu)

        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        LayEmp.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "LayEmp", False)

        Using acTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
            Dim IdCol As ObjectIdCollection = civDoc.GetSiteIds
            For Each oid As ObjectId In IdCol
                Dim site As Autodesk.Civil.DatabaseServices.Site = acTrans.GetObject(oid, OpenMode.ForRead)
                ' A site whose name starts with an opening brace or ends with a closing brace is
                ' left out of the list.
                If site.Name.StartsWith("{") OrElse site.Name.EndsWith("}") Then Continue For
                SrcSit.Items.Add(site.Name)
            Next
        End Using
        ' With no usable site nothing is selected, ParLst stays empty and MainForm_Shown then
        ' disables Accept.
        If SrcSit.Items.Count > 0 Then SrcSit.SelectedIndex = 0

        Me.KeyPreview = True
        IsInit = False
    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Runs after Load, so ParLst already holds the first site's parcels.
        If ParLst.Items.Count = 0 Then
            Call EchoString(ActEdt, "Site [" & SrcSit.Text & "] Contains No Parcels!", True)
            Me.Accept.Enabled = False
        Else
            Me.Accept.Enabled = True
        End If
    End Sub

    Private Sub ParAll_Click(sender As Object, e As EventArgs) Handles ParAll.Click
        ' IsInit stays True while each item is selected, so the handler does not rebuild fields
        ' per item; it is then called once with the final selection.
        IsInit = True
        For i As Integer = 0 To ParLst.Items.Count - 1
            Call ParLst.SetSelected(i, True)
        Next
        IsInit = False
        Call ParLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub ParNon_Click(sender As Object, e As EventArgs) Handles ParNon.Click
        ' Same bulk pattern as ParAll_Click; with nothing selected the rebuilt list holds only the
        ' five Basics entries.
        IsInit = True
        For i As Integer = 0 To ParLst.Items.Count - 1
            Call ParLst.SetSelected(i, False)
        Next
        IsInit = False
        Call ParLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub ParLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ParLst.SelectedIndexChanged
        ' The field list is rebuilt from scratch: the five Basics entries first, then each
        ' extended-data key of the selected parcels in first-seen order, skipping keys
        ' GenStrings.Contains already finds. Every field ends selected, so earlier field choices
        ' are lost.
        If Not IsInit Then
            Dim IniTim As Date = Now

            ' DoEvents lets the echoed message appear before the work starts.
            Call EchoString(ActEdt, "DS> Collecting Parcel Fields ... ", False) : Call GenSystem.DoEvents()

            Dim fldCol As New List(Of String)
            fldCol.Add("Basics|Site") : fldCol.Add("Basics|Name") : fldCol.Add("Basics|Area") : fldCol.Add("Basics|Perimeter") : fldCol.Add("Basics|Centroid")
            For i As Integer = 0 To ParLst.SelectedItems.Count - 1
                Dim seltxt As String = ParLst.SelectedItems(i)
                Dim parcelInfo As Parcels.ParcelInfo = ParDic(seltxt)
                For Each extKvp As KeyValuePair(Of String, String) In parcelInfo.ExtDat
                    If Not GenStrings.Contains(fldCol, extKvp.Key, True) Then fldCol.Add(extKvp.Key)
                Next
            Next
            FldLst.Items.Clear()
            FldLst.Items.AddRange(fldCol.ToArray)
            Call FldAll_Click(Nothing, Nothing)

            Call EchoString(ActEdt, "DS> Collecting Parcel Fields ... " & Now.Subtract(IniTim).TotalSeconds.ToString("0.0000 Seconds"), True)
            Call GenSystem.DoEvents()
        End If
    End Sub

    Private Sub PlnSel_Click(sender As Object, e As EventArgs) Handles PlnSel.Click
        Call FormHide(ActEdt, Me, False)
        Call FormShow(ActEdt, Me, False)
    End Sub

    Private Sub SrcSit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SrcSit.SelectedIndexChanged
        Dim IniTim As Date = Now

        Call EchoString(ActEdt, "DS> Collecting Site Parcel Data ... ", False) : Call GenSystem.DoEvents()

        Dim parks As New List(Of String)
        Dim civDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim acCurDbs As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' ParDic is emptied before refilling; ParDic.Add throws if two parcels of the site share a
        ' name.
        ParDic.Clear()
        Using acTrans As Transaction = acCurDbs.TransactionManager.StartTransaction()
            Dim siteIdCol As ObjectIdCollection = civDoc.GetSiteIds
            For Each siteId As ObjectId In siteIdCol
                Dim acSite As Autodesk.Civil.DatabaseServices.Site = siteId.GetObject(OpenMode.ForRead)
                ' Site names compare case-insensitively, and only the first matching site is read.
                If acSite.Name.ToUpper = SrcSit.Text.ToUpper Then
                    Dim parId As ObjectIdCollection = acSite.GetParcelIds
                    For Each oid As ObjectId In parId
                        Dim parcel As Autodesk.Civil.DatabaseServices.Parcel = oid.GetObject(OpenMode.ForRead)
                        ' Parcel data is looked up under the site name, a spaced bar and the
                        ' parcel name; site Lots and parcel 12 give "Lots | 12".
                        Dim pardat As Parcels.ParcelInfo = Parcels.GetData(SrcSit.Text & " | " & parcel.Name, True)
                        ParDic.Add(parcel.Name, pardat)
                        parks.Add(parcel.Name)
                    Next
                    Exit For
                End If
            Next
            acTrans.Commit()
        End Using

        GenStrings.SortNumericAlpha(parks)

        ParLst.Items.Clear()
        ParLst.Items.AddRange(parks.ToArray)

        ' Defaults follow the site: site Lots gives table LOTS-ODTABLE and layer Lots-Polylines.
        TblNam.Text = SrcSit.Text.ToUpper & "-ODTABLE"
        LayLst.Text = SrcSit.Text & "-Polylines"

        Call EchoString(ActEdt, "DS> Collecting Site Parcel Data ... " & Now.Subtract(IniTim).TotalSeconds.ToString("0.0000 Seconds"), True)
        Call GenSystem.DoEvents()

        '>>>>> Gather Fields
        Call ParAll_Click(Nothing, Nothing)

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        Call ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Optionally erases every entity on the target layer, then gets the layer's id into LayOid. It
    ''' must be called inside an open transaction, since ObjectId.GetObject opens entities through
    ''' the top transaction.
    ''' </summary>
    Private Sub LayerPrepare()
        If LayEmp.Checked Then
            Dim slctValues(0) As TypedValue
            slctValues(0) = New TypedValue(DxfCode.LayerName, LayLst.Text)
            Dim slctFilter As SelectionFilter = New SelectionFilter(slctValues)
            ' The filter matches entities by layer name; with no match the status is not OK and
            ' nothing is erased.
            Dim prSltRes As PromptSelectionResult = ActEdt.SelectAll(slctFilter)
            If prSltRes.Status = PromptStatus.OK Then
                For Each oid As ObjectId In prSltRes.Value.GetObjectIds
                    Dim ent As Entity = oid.GetObject(OpenMode.ForWrite)
                    ent.Erase()
                Next
            End If
        End If

        ' The id returned by LayerAdd is what Accept assigns to each new polyline.
        LayOid = ActDbs.LayerAdd(LayLst.Text, -1)
    End Sub

End Class
