' A form that copies Civil 3D parcels of one site into model space as polylines, each with an
' AutoCAD Map object data record. Choosing a site loads each parcel's info into ParDic and lists
' the parcel names. Selecting parcels rebuilds the field list from five basic fields plus every
' extended-data key of the selected parcels. On the first tab, Accept drops and recreates the
' object data table, prepares the target layer, then adds one polyline and record per single-loop
' parcel. IsInit suppresses field-list rebuilds during bulk selection, and the empty-layer choice
' is kept in the registry between sessions.
Imports DotNetSupp
Imports DotNetSupp.GenDataTable

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.Gis.Map.ObjectData

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Public Class ParObjData
    ''' <summary>
    ''' True until loading ends; while set, ParLst_SelectedIndexChanged returns at once, which
    ''' ParAll and ParNon use to avoid a rebuild for every item they select.
    ''' </summary>
    Dim IsInit As Boolean = True
    Dim PlnLst As New List(Of ObjectId)
    ''' <summary>
    ''' Set by LayerPrepare, which must run before polylines are appended, because each new polyline
    ''' is placed on this layer.
    ''' </summary>
    Dim LayOid As ObjectId = ObjectId.Null
    ''' <summary>
    ''' Keyed by parcel name. Entries are overwritten by name and never cleared here, so the field
    ''' analysis in Accept sees every parcel loaded so far, not just the current site's.
    ''' </summary>
    Dim ParDic As New Dictionary(Of String, Parcels.ParcelInfo)
    ''' <summary>
    ''' Used both as the registry key for saved settings and as the help topic.
    ''' </summary>
    Dim ObjKey As String = "ParObjDat"

    ''' <summary>
    ''' accept action
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' Tab 0 exports parcels; tab 1 only prepares the layer.
        If TabCon.SelectedIndex = 0 Then

            If ParLst.SelectedItems.Count > 0 Then

                Using Trans = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                    Dim BlkTrt As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                    Dim MapApp As Autodesk.Gis.Map.MapApplication = Autodesk.Gis.Map.HostMapApplicationServices.Application
                    MapApp.ActiveProject.ODTables.GetTableNames()
                    ' A table with the same name is removed first so that the Add below does not
                    ' collide; its existing records go with it.
                    If MapApp.ActiveProject.ODTables.IsTableDefined(TblNam.Text) Then
                        MapApp.ActiveProject.ODTables.RemoveTable(TblNam.Text)
                    End If

                    Dim IndOdf As Autodesk.Gis.Map.ObjectData.FieldDefinitions = MapApp.ActiveProject.MapUtility.NewODFieldDefinitions
                    ' Collects the values of each extended-data key across all parcels in ParDic,
                    ' grouped case-insensitively, so that FieldAnalyze can infer one type per key.
                    ' The first occurrence stores the key as written, with its value passed
                    ' through GenStrings.ToList; later occurrences append the raw value. For
                    ' example, "Zone" then "ZONE" both end up in the list under "Zone".
                    Dim DatFld As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
                    For Each KevVal As KeyValuePair(Of String, Parcels.ParcelInfo) In ParDic
                        For Each SubKv As KeyValuePair(Of String, String) In KevVal.Value.ExtDat
                            If DatFld.ContainsKey(SubKv.Key.ToUpper) Then
                                Dim TmpLst As List(Of String) = DatFld(SubKv.Key.ToUpper)
                                TmpLst.Add(SubKv.Value)
                                DatFld(SubKv.Key.ToUpper) = TmpLst
                            Else
                                DatFld.Add(SubKv.Key, GenStrings.ToList(SubKv.Value, ","))
                            End If
                        Next
                    Next
                    ' Each DataField carries FldNam and FldTyp; below, "N" maps to Integer, "F" to
                    ' Real, and any other type to Character.
                    Dim FldDef As List(Of DataField) = GenDataTable.FieldAnalyze(DatFld)

                    ' Column position, advanced only when a column is actually added. Columns are
                    ' therefore packed in the order the fields are selected, and a selected name
                    ' matching no DataField adds nothing.
                    Dim Indx As Integer = 0
                    For Each ColVal As String In FldLst.SelectedItems
                        Select Case ColVal
                            Case "Basics|Site"
                                IndOdf.AddColumn(FieldDefinition.Create("Site", "Parcel Site", Autodesk.Gis.Map.Constants.DataType.Character), Indx)
                                Indx += 1
                            Case "Basics|Name"
                                IndOdf.AddColumn(FieldDefinition.Create("Name", "Parcel Name", Autodesk.Gis.Map.Constants.DataType.Character), Indx)
                                Indx += 1
                            Case "Basics|Area"
                                IndOdf.AddColumn(FieldDefinition.Create("Area", "Parcel Area", Autodesk.Gis.Map.Constants.DataType.Real), Indx)
                                Indx += 1
                            Case "Basics|Perimeter"
                                IndOdf.AddColumn(FieldDefinition.Create("Perimeter", "Parcel Perimeter", Autodesk.Gis.Map.Constants.DataType.Real), Indx)
                                Indx += 1
                            Case "Basics|Centroid"
                                IndOdf.AddColumn(FieldDefinition.Create("Centroid", "Parcel Centroid", Autodesk.Gis.Map.Constants.DataType.Point), Indx)
                                Indx += 1
                            Case Else
                                If DatFld.Count > 0 Then
                                    For Each FldInf As DataField In FldDef
                                        If FldInf.FldNam = ColVal Then
                                            Select Case FldInf.FldTyp
                                                Case "N"
                                                    IndOdf.AddColumn(FieldDefinition.Create(ColVal, ColVal, Autodesk.Gis.Map.Constants.DataType.[Integer]), Indx)
                                                    Indx += 1
                                                Case "F"
                                                    IndOdf.AddColumn(FieldDefinition.Create(ColVal, ColVal, Autodesk.Gis.Map.Constants.DataType.Real), Indx)
                                                    Indx += 1
                                                Case Else
                                                    IndOdf.AddColumn(FieldDefinition.Create(ColVal, ColVal, Autodesk.Gis.Map.Constants.DataType.Character), Indx)
                                                    Indx += 1
                                            End Select
                                        End If
                                    Next
                                End If
                        End Select
                    Next
                    ' The table is built from IndOdf and then fetched back by name, so that
                    ' records can be initialised and added through it.
                    MapApp.ActiveProject.ODTables.Add(TblNam.Text, IndOdf, LayLst.Text, True)
                    Dim ObjTbl As Table = MapApp.ActiveProject.ODTables(TblNam.Text)

                    ' Runs before the loop because it may erase the old contents of the target
                    ' layer and sets LayOid, which the new polylines use.
                    LayerPrepare()

                    For PlnIdx As Integer = 0 To ParLst.SelectedItems.Count - 1
                        Dim ParNam As String = CStr(ParLst.SelectedItems(PlnIdx))
                        Dim ParInf As Parcels.ParcelInfo = ParDic.Item(ParNam)
                        Dim ParObj As Parcel = Trans.GetObject(ParInf.ObjOid, OpenMode.ForRead)
                        ' Only parcels with exactly one loop are exported; others are reported on
                        ' the command line and get no polyline or record.
                        If ParObj.AcadObject.ParcelLoops.Count = 1 Then

                            ' The polyline comes ready-made from ParcelInfo. It is appended to
                            ' model space and registered with the transaction, so it persists only
                            ' if Commit is reached.
                            Dim PlnNew As Polyline = ParInf.PlnObj
                            PlnNew.LayerId = LayOid
                            BlkTrt.AppendEntity(PlnNew)
                            Trans.AddNewlyCreatedDBObject(PlnNew, True)
                            Dim MapRec As Record = Record.Create()
                            ObjTbl.InitRecord(MapRec)
                            ' InitRecord sizes the record to the table's columns. Because the
                            ' table was built from IndOdf, index RecIdx refers to the same field
                            ' in both.
                            For RecIdx As Integer = 0 To MapRec.Count - 1
                                Dim CmnFld As FieldDefinition = IndOdf.Item(RecIdx)
                                Dim FldMap As Autodesk.Gis.Map.Utilities.MapValue = MapRec.Item(RecIdx)
                                ' Basic columns are matched by exact name. An extended-data key
                                ' named, say, "Area" would therefore be filled with the parcel
                                ' area instead of its own value.
                                Select Case CmnFld.Name
                                    Case "Area"
                                        FldMap.Assign(ParObj.Area)
                                    Case "Centroid"
                                        FldMap.Assign(ParObj.Centroid)
                                    Case "Name"
                                        FldMap.Assign(ParObj.Name)
                                    Case "Perimeter"
                                        FldMap.Assign(SupExtCurve.Length2D(ParObj))
                                    Case "Site"
                                        FldMap.Assign(ParInf.SitNam)
                                    Case Else
                                        ' Matching is case-insensitive, but an exact-case key wins
                                        ' and stops the search; otherwise the last
                                        ' case-insensitive match is used. With keys "owner"=X and
                                        ' "Owner"=Y, column "Owner" gets Y, and column "OWNER"
                                        ' also gets Y as the last match.
                                        Dim ColVal As String = Nothing
                                        For Each Kvp As KeyValuePair(Of String, String) In ParInf.ExtDat
                                            If String.Equals(Kvp.Key, CmnFld.Name, StringComparison.OrdinalIgnoreCase) Then
                                                ColVal = Kvp.Value
                                                If Kvp.Key = CmnFld.Name Then Exit For
                                            End If
                                        Next
                                        ' A parcel lacking the key leaves the field at the default
                                        ' set by InitRecord.
                                        If ColVal IsNot Nothing Then FldMap.Assign(ColVal)
                                End Select
                            Next
                            ' The record is attached to the polyline just appended, whose ObjectId
                            ' is valid once it is in the database.
                            ObjTbl.AddRecord(MapRec, PlnNew.ObjectId)
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error: Parcel (" & ParObj.Name & ") Contain Multiple Loops !!!", True)
                        End If

                    Next

                    Trans.Commit()

                End Using

                ' The form closes only after a parcel export; with nothing selected it stays open.
                Me.Close()
                Exit Sub
            Else
                MsgBox("No Parcels Selected", MsgBoxStyle.Exclamation)
            End If

        ElseIf TabCon.SelectedIndex = 1 Then

            ' This tab only prepares the layer and commits.
            If PlnLst.Count > 0 Then

                Using Trans = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                    Dim BlkTrt As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    Dim MapApp As Autodesk.Gis.Map.MapApplication = Autodesk.Gis.Map.HostMapApplicationServices.Application
                    LayerPrepare()

                    Trans.Commit()

                End Using
            Else
                MsgBox("No Polylines Selected", MsgBoxStyle.Exclamation)
            End If

        End If

    End Sub

    ''' <summary>
    ''' cancel action
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub


    Private Sub FldAll_Click(sender As Object, e As EventArgs) Handles FldAll.Click

        ' Also called after each field-list rebuild, so all fields start out selected.
        For Indx As Integer = 0 To FldLst.Items.Count - 1
            FldLst.SetSelected(Indx, True)
        Next

    End Sub

    Private Sub FldNon_Click(sender As Object, e As EventArgs) Handles FldNon.Click
        For Indx As Integer = 0 To FldLst.Items.Count - 1
            FldLst.SetSelected(Indx, False)
        Next
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close path, including Escape, Cancel and Accept.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "LayEmp", LayEmp.Checked)
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        ' The title is prefixed only when no debugger is attached.
        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        ' Defaults to unchecked when no saved value exists.
        LayEmp.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "LayEmp", False))

        Using Trans = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim SitIds As ObjectIdCollection = CivilApplication.ActiveDocument.GetSiteIds
            For Each Oid As ObjectId In SitIds
                Dim StCiv As Site = Trans.GetObject(Oid, OpenMode.ForRead)
                ' Names are skipped if they either start with "{" or end with "}"; "{Temp" and
                ' "Temp}" are both excluded.
                If Not StCiv.Name.StartsWith("{") AndAlso Not StCiv.Name.EndsWith("}") Then
                    SrcSit.Items.Add(StCiv.Name)
                End If
            Next
        End Using
        ' Setting the index fires SrcSit_SelectedIndexChanged, which loads the parcels and selects
        ' them all. If there are no sites, the parcel list stays empty and Shown disables Accept.
        If SrcSit.Items.Count > 0 Then SrcSit.SelectedIndex = 0

        ' Lets Escape reach the form's KeyDown handler even when a control has focus.
        Me.KeyPreview = True
        IsInit = False
    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If ParLst.Items.Count = 0 Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "Site [" & SrcSit.Text & "] Contains No Parcels!", True)
            Accept.Enabled = False
        Else
            Accept.Enabled = True
        End If
    End Sub

    Private Sub ParAll_Click(sender As Object, e As EventArgs) Handles ParAll.Click
        ' Suppresses a rebuild per item, then rebuilds once below. IsInit is left False afterwards
        ' whatever its previous value was.
        IsInit = True
        For Indx As Integer = 0 To ParLst.Items.Count - 1
            ParLst.SetSelected(Indx, True)
        Next
        IsInit = False
        ParLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub ParNon_Click(sender As Object, e As EventArgs) Handles ParNon.Click
        IsInit = True
        For Indx As Integer = 0 To ParLst.Items.Count - 1
            ParLst.SetSelected(Indx, False)
        Next
        IsInit = False
        ParLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub ParLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ParLst.SelectedIndexChanged
        If IsInit Then Exit Sub
        Dim StrTim As DateTime = Now
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Parcel Fields ... ", False)
        ' Lets the command-line message show before the loop starts.
        GenSystem.DoEvents()
        ' The five fixed entries always come first, in the form Accept's Select Case expects.
        ' Extended-data keys follow in the order first seen, skipped when GenStrings.Contains
        ' already finds them.
        Dim ColNam As New List(Of String)
        ColNam.Add("Basics|Site")
        ColNam.Add("Basics|Name")
        ColNam.Add("Basics|Area")
        ColNam.Add("Basics|Perimeter")
        ColNam.Add("Basics|Centroid")

        For i As Integer = 0 To ParLst.SelectedItems.Count - 1
            Dim ParNam As String = CStr(ParLst.SelectedItems(i))
            Dim ParInf As Parcels.ParcelInfo = ParDic.Item(ParNam)
            For Each Kvp As KeyValuePair(Of String, String) In ParInf.ExtDat
                If Not GenStrings.Contains(ColNam, Kvp.Key, True) Then ColNam.Add(Kvp.Key)
            Next
        Next

        FldLst.Items.Clear()
        FldLst.Items.AddRange(ColNam.ToArray)
        ' Any previous field choices are discarded on each rebuild.
        FldAll_Click(Nothing, Nothing)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Parcel Fields ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"), True)
        GenSystem.DoEvents()

    End Sub


    ''' <summary>
    ''' polyline selection from drawing
    ''' </summary>
    Private Sub PlnSel_Click(sender As Object, e As EventArgs) Handles PlnSel.Click
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    ''' <summary>
    ''' parcel site selection
    ''' </summary>
    Private Sub SrcSit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SrcSit.SelectedIndexChanged

        Dim StrTim As DateTime = Now
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Site Parcel Data ... ", False)
        GenSystem.DoEvents()
        Dim SrcLst As New List(Of String)
        Dim SrcDoc As CivilDocument = CivilApplication.ActiveDocument
        ' Oid.GetObject needs this open transaction to be the top transaction.
        Using Trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction

            For Each Oid As ObjectId In SrcDoc.GetSiteIds
                Dim SitObj As Site = Oid.GetObject(OpenMode.ForRead)
                ' Site names are compared case-insensitively, and only the first matching site is
                ' read.
                If SitObj.Name.ToUpper = SrcSit.Text.ToUpper Then
                    For Each PlnOid As ObjectId In SitObj.GetParcelIds
                        Dim ParObj As Parcel = PlnOid.GetObject(OpenMode.ForRead)
                        ' Parcel data is requested under the key "site | parcel name".
                        Dim ParInf As Parcels.ParcelInfo = Parcels.GetData(SrcSit.Text & " | " & ParObj.Name, True)
                        ParDic(ParObj.Name) = ParInf
                        SrcLst.Add(ParObj.Name)
                    Next
                    Exit For
                End If
            Next

            Trans.Commit()

        End Using

        GenStrings.SortNumericAlpha(SrcLst)
        ParLst.Items.Clear()
        ParLst.Items.AddRange(SrcLst.ToArray)
        ' Overwrites any user edits. For site "North" this gives table "NORTH-ODTABLE" and layer
        ' "North-Polylines".
        TblNam.Text = SrcSit.Text.ToUpper & "-ODTABLE"
        LayLst.Text = SrcSit.Text & "-Polylines"
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Site Parcel Data ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"), True)
        GenSystem.DoEvents()
        ' Selecting all parcels then triggers one field-list rebuild.
        ParAll_Click(Nothing, Nothing)

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub LayerPrepare()
        ' When checked, every entity on the target layer is erased. The entities are opened for
        ' write through GetObject, which relies on the caller's open transaction. SelectAll
        ' returns a non-OK status when nothing matches, and then nothing is erased.
        If LayEmp.Checked Then
            Dim SltFlt As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
            SltFlt.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(CInt(Autodesk.AutoCAD.DatabaseServices.DxfCode.LayerName), LayLst.Text))
            Dim SltFil As New SelectionFilter(SltFlt.ToArray)
            Dim SltRds As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(SltFil)
            If SltRds.Status = PromptStatus.OK Then
                For Each FrmOid As ObjectId In SltRds.Value.GetObjectIds
                    Dim FrmEnt As Autodesk.AutoCAD.DatabaseServices.Entity = FrmOid.GetObject(OpenMode.ForWrite)
                    FrmEnt.Erase()
                Next
            End If
        End If

        ' Stores the ObjectId that LayerAdd returns for the layer named in LayLst.
        LayOid = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, LayLst.Text, -1)

    End Sub

End Class
