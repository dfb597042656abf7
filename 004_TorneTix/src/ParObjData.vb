' Exports the parcels of a chosen Civil 3D site as model-space polylines that carry Map object
' data. Choosing a site fills the parcel list and a name-keyed dictionary of ParcelInfo. Each
' change in the parcel selection rebuilds the field list from five basic fields plus every
' extended-data key of the selected parcels. Accept on the first tab replaces the object data
' table of the entered name and defines a column for each selected field. It then prepares the
' target layer and adds each single-loop parcel's polyline with one record attached. The IsInit
' flag holds back field collection while selections are changed in bulk.
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports A = Autodesk.AutoCAD
Imports AA = Autodesk.AutoCAD.ApplicationServices
Imports AB = Autodesk.AutoCAD.ApplicationServices.Core
Imports AD = Autodesk.AutoCAD.DatabaseServices
Imports AE = Autodesk.AutoCAD.EditorInput
Imports AG = Autodesk.AutoCAD.Geometry
Imports AI = Autodesk.AutoCAD.GraphicsInterface
Imports AAE = Autodesk.AutoCAD.ApplicationServices.Application
Imports X = Autodesk.Gis.Map
Imports XD = Autodesk.Gis.Map.ObjectData
Imports XPath = System.IO.Path
Imports W = System.Windows
Imports WF = System.Windows.Forms
Imports D = System.Drawing
Imports CD = Autodesk.Gis.Map.Constants
Imports acAppCivil = Autodesk.Civil.ApplicationServices.CivilDocument
Imports DND = DotNetSupp

Public Class ParObjData
    ''' <summary>
    ''' Starts True so selection events raised while the form loads are ignored; ParAll_Click and
    ''' ParNon_Click raise it around their loops and then collect fields once.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Read only by the second tab's Accept branch, which runs the layer step when the list has
    ''' entries.
    ''' </summary>
    Private PlnLst As List(Of ObjectId) = New List(Of ObjectId)
    ''' <summary>
    ''' Set by LayerPrepare; the parcel loop in Accept_Click puts every new polyline on this layer,
    ''' so LayerPrepare must run before that loop.
    ''' </summary>
    Private LayOid As ObjectId = ObjectId.Null
    ''' <summary>
    ''' Keyed by parcel name as shown in ParLst, so a selected list item maps straight to its
    ''' ParcelInfo.
    ''' </summary>
    Private ParDic As Dictionary(Of String, Parcels.ParcelInfo) = New Dictionary(Of String, Parcels.ParcelInfo)
    ''' <summary>
    ''' Used both as the registry subkey for saved options and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "ParObjDat"
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        If TabCon.SelectedIndex = 0 Then
            If ParLst.SelectedItems.Count > 0 Then
                Using TR As AD.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                    Dim BTR As AD.BlockTableRecord
                    Dim PlnObj As AD.Polyline
                    Dim ParOdt As X.ObjectData.Table

                    BTR = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, AD.OpenMode.ForWrite)

                    Dim MAPP As X.MapApplication = X.HostMapApplicationServices.Application
                    Dim Tn As System.Collections.Specialized.StringCollection = MAPP.ActiveProject.ODTables.GetTableNames
                    ' An existing table of the same name is dropped, so each export rebuilds the
                    ' table from scratch instead of appending to it.
                    If MAPP.ActiveProject.ODTables.IsTableDefined(TblNam.Text) Then MAPP.ActiveProject.ODTables.RemoveTable(TblNam.Text)

                    Dim PrjFld As XD.FieldDefinitions = MAPP.ActiveProject.MapUtility.NewODFieldDefinitions

                    'ANALYZE FIELDS
                    Dim PrjTyp As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
                    For Each KVP As KeyValuePair(Of String, Parcels.ParcelInfo) In ParDic
                        With KVP.Value
                            For Each ITM As KeyValuePair(Of String, String) In .ExtDat
                                If PrjTyp.ContainsKey(ITM.Key.ToUpper) Then
                                    Dim VLueLs As List(Of String) = PrjTyp(ITM.Key.ToUpper)
                                    VLueLs.Add(ITM.Value)
                                    PrjTyp(ITM.Key.ToUpper) = VLueLs
                                Else
                                    PrjTyp.Add(ITM.Key, DND.GenStrings.ToList(ITM.Value, ","))
                                End If
                            Next
                        End With
                    Next

                    Dim DtFlds As List(Of DND.GenDataTable.DataField) = DND.GenDataTable.FieldAnalyze(PrjTyp)
                    Dim IxNum As Integer = 0
                    ' IxNum grows only when a column is actually added. If Site, Area and a custom
                    ' "Zone" are chosen, they become columns 0, 1 and 2 with no gaps for the
                    ' skipped basics.
                    For Each FldIte As String In FldLst.SelectedItems
                        Select Case FldIte
                            Case "Basics|Site"
                                PrjFld.AddColumn(XD.FieldDefinition.Create("Site", "Parcel Site", CD.DataType.Character), IxNum) : IxNum += 1
                            Case "Basics|Name"
                                PrjFld.AddColumn(XD.FieldDefinition.Create("Name", "Parcel Name", CD.DataType.Character), IxNum) : IxNum += 1
                            Case "Basics|Area"
                                PrjFld.AddColumn(XD.FieldDefinition.Create("Area", "Parcel Area", CD.DataType.Real), IxNum) : IxNum += 1
                            Case "Basics|Perimeter"
                                PrjFld.AddColumn(XD.FieldDefinition.Create("Perimeter", "Parcel Perimeter", CD.DataType.Real), IxNum) : IxNum += 1
                            Case "Basics|Centroid"
                                PrjFld.AddColumn(XD.FieldDefinition.Create("Centroid", "Parcel Centroid", CD.DataType.Point), IxNum) : IxNum += 1
                            ' A custom field gets a column only when FieldAnalyze returned an
                            ' entry whose name matches exactly. "N" maps to Integer, "F" to Real,
                            ' and any other code to Character.
                            Case Else
                                If PrjTyp.Count > 0 Then
                                    For Each DatExt As DND.GenDataTable.DataField In DtFlds
                                        If DatExt.FldNam = FldIte Then
                                            Select Case DatExt.FldTyp
                                                Case "N"
                                                    PrjFld.AddColumn(XD.FieldDefinition.Create(FldIte, FldIte, CD.DataType.Integer), IxNum) : IxNum += 1
                                                Case "F"
                                                    PrjFld.AddColumn(XD.FieldDefinition.Create(FldIte, FldIte, CD.DataType.Real), IxNum) : IxNum += 1
                                                Case Else
                                                    PrjFld.AddColumn(XD.FieldDefinition.Create(FldIte, FldIte, CD.DataType.Character), IxNum) : IxNum += 1
                                            End Select
                                        End If
                                    Next
                                End If
                        End Select
                    Next

                    ' Creates the table from the collected definitions, with the layer name text
                    ' passed as the table description. The table is then fetched back by name so
                    ' records can be initialised against it.
                    MAPP.ActiveProject.ODTables.Add(TblNam.Text, PrjFld, LayLst.Text, True)
                    ParOdt = MAPP.ActiveProject.ODTables(TblNam.Text)

                    'LAYER
                    LayerPrepare()

                    For IX As Integer = 0 To ParLst.SelectedItems.Count - 1
                        Dim PlnNam As String = ParLst.SelectedItems.Item(IX)
                        Dim PlnPrc As Parcels.ParcelInfo = ParDic.Item(PlnNam)

                        'SELECT PARCEL /POLYLINE
                        Dim ParObj As Autodesk.Civil.DatabaseServices.Parcel = TR.GetObject(PlnPrc.ObjOid, OpenMode.ForRead)
                        ' ParcelLoops is reached through the late-bound COM object. Only parcels
                        ' with exactly one loop are exported; others are reported on the command
                        ' line and skipped.
                        Dim COMO As Object = ParObj.AcadObject
                        If COMO.ParcelLoops.Count = 1 Then
                            PlnObj = PlnPrc.PlnObj
                            PlnObj.LayerId = LayOid
                            BTR.AppendEntity(PlnObj)
                            TR.AddNewlyCreatedDBObject(PlnObj, True)

                            ' InitRecord shapes the record to the table's columns. Field IY in
                            ' PrjFld and value IY in the record therefore describe the same
                            ' column, and the name of that field chooses which value is assigned.
                            Dim ITMrec As XD.Record = XD.Record.Create
                            ParOdt.InitRecord(ITMrec)

                            For IY As Integer = 0 To ITMrec.Count - 1
                                Dim ITMfld As XD.FieldDefinition = PrjFld.Item(IY)
                                Dim ITMval As X.Utilities.MapValue = ITMrec.Item(IY)
                                Select Case ITMfld.Name
                                    Case "Area"
                                        ITMval.Assign(ParObj.Area)
                                    Case "Centroid"
                                        ITMval.Assign(ParObj.Centroid)
                                    Case "Name"
                                        ITMval.Assign(ParObj.Name)
                                    Case "Perimeter"
                                        ' Perimeter is taken as the 2D length of the parcel,
                                        ' computed by SupExtCurve.Length2D.
                                        ITMval.Assign(SupExtCurve.Length2D(ParObj))
                                    Case "Site"
                                        ITMval.Assign(PlnPrc.SitNam)
                                    Case Else
                                        ' A property collected from other parcels but absent on
                                        ' this one is left empty.
                                        If PlnPrc.ExtDat.ContainsKey(ITMfld.Name) Then ITMval.Assign(PlnPrc.ExtDat.Item(ITMfld.Name))
                                End Select
                            Next
                            ' The record is attached to the polyline just appended, so the
                            ' polyline must already be in the database here.
                            ParOdt.AddRecord(ITMrec, PlnObj.ObjectId)

                        Else
                            EchoString(ActEdt, "DS> Error: Parcel (" & ParObj.Name & ") Contain Multiple Loops !!!", True)
                        End If
                    Next
                    ' Any entities erased by LayerPrepare were opened inside this transaction, so
                    ' their removal commits together with the new polylines and records.
                    TR.Commit()
                End Using
                Me.Close()
            Else
                MsgBox("No Parcels Selected", MsgBoxStyle.Exclamation)
            End If
        ElseIf TabCon.SelectedIndex = 1 Then
            If PlnLst.Count > 0 Then
                ' The second tab only prepares the layer (emptying it if LayEmp is checked) and
                ' commits; it creates no table or records.
                Using TR As AD.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                    Dim BTR As AD.BlockTableRecord

                    BTR = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, AD.OpenMode.ForWrite)

                    Dim MAPP As X.MapApplication = X.HostMapApplicationServices.Application

                    'LAYER
                    LayerPrepare()

                    TR.Commit()
                End Using
            Else
                MsgBox("No Polylines Selected", MsgBoxStyle.Exclamation)
            End If
        End If
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub FldAll_Click(sender As Object, e As EventArgs) Handles FldAll.Click
        For IX As Integer = 0 To FldLst.Items.Count - 1
            FldLst.SetSelected(IX, True)
        Next
    End Sub
    Private Sub FldNon_Click(sender As Object, e As EventArgs) Handles FldNon.Click
        For IX As Integer = 0 To FldLst.Items.Count - 1
            FldLst.SetSelected(IX, False)
        Next
    End Sub
    Private Sub MainForm_FormClosing(sender As Object, e As WF.FormClosingEventArgs) Handles Me.FormClosing
        ' Persists the "empty layer first" choice so MainForm_Load can restore it next time.
        DND.GenRegistry.RegPutValue("C3DTools", ObjKey, "LayEmp", LayEmp.Checked)
    End Sub
    Private Sub MainForm_KeyDown(sender As Object, e As WF.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = WF.Keys.Escape Then Me.Close()
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If ActEdt.DarkTheme Then DND.GenForms.SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        LayEmp.Checked = DND.GenRegistry.RegGetValue("C3DTools", ObjKey, "LayEmp", False)

        Using TR As AD.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim CDOC As acAppCivil = CivilApplication.ActiveDocument
            Dim SITLS As ObjectIdCollection = CDOC.GetSiteIds
            For Each EBJID As ObjectId In SITLS
                Dim CSIT As Site = TR.GetObject(EBJID, OpenMode.ForRead)
                ' Sites whose name starts with "{" or ends with "}" are left out of the list.
                If Not CSIT.Name.StartsWith("{") AndAlso Not CSIT.Name.EndsWith("}") Then SrcSit.Items.Add(CSIT.Name)
            Next
        End Using
        ' Selecting the first site raises SrcSit_SelectedIndexChanged, which loads its parcels,
        ' selects them all and collects their fields before the form is shown.
        If SrcSit.Items.Count > 0 Then SrcSit.SelectedIndex = 0

        Me.KeyPreview = True
        IsInit = False
    End Sub
    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' With no parcels loaded there is nothing to export, so Accept stays disabled.
        If ParLst.Items.Count = 0 Then
            EchoString(ActEdt, "Site [" & SrcSit.Text & "] Contains No Parcels!", True)
            Accept.Enabled = False
        Else
            Accept.Enabled = True
        End If
    End Sub
    Private Sub ParAll_Click(sender As Object, e As EventArgs) Handles ParAll.Click
        IsInit = True
        For IX As Integer = 0 To ParLst.Items.Count - 1
            ParLst.SetSelected(IX, True)
        Next
        IsInit = False
        ' Called once after the loop so the field list is rebuilt a single time rather than on
        ' every SetSelected.
        ParLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    Private Sub ParNon_Click(sender As Object, e As EventArgs) Handles ParNon.Click
        IsInit = True
        For IX As Integer = 0 To ParLst.Items.Count - 1
            ParLst.SetSelected(IX, False)
        Next
        IsInit = False
        ParLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    Private Sub ParLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ParLst.SelectedIndexChanged
        If Not IsInit Then
            ' The field list always starts with the five basic entries, whose "Basics|" names
            ' Accept_Click maps to the fixed columns. Custom keys of the selected parcels follow
            ' in first-seen order, with a duplicate test made by GenStrings.Contains. All fields
            ' are then selected by default.
            Dim NowStr As Date = Now
            EchoString(ActEdt, "DS> Collecting Parcel Fields ... ", False) : DND.GenSystem.DoEvents()
            Dim FldAlc As List(Of String) = New List(Of String)
            FldAlc.Add("Basics|Site")
            FldAlc.Add("Basics|Name")
            FldAlc.Add("Basics|Area")
            FldAlc.Add("Basics|Perimeter")
            FldAlc.Add("Basics|Centroid")
            For IX As Integer = 0 To ParLst.SelectedItems.Count - 1
                Dim PlnNam As String = ParLst.SelectedItems.Item(IX)
                Dim PlnPrc As Parcels.ParcelInfo = ParDic.Item(PlnNam)
                For Each PlnFld As KeyValuePair(Of String, String) In PlnPrc.ExtDat
                    If Not DND.GenStrings.Contains(FldAlc, PlnFld.Key, True) Then FldAlc.Add(PlnFld.Key)
                Next
            Next
            FldLst.Items.Clear()
            FldLst.Items.AddRange(FldAlc.ToArray)
            FldAll_Click(Nothing, Nothing)
            EchoString(ActEdt, "DS> Collecting Parcel Fields ... " & Now.Subtract(NowStr).TotalSeconds.ToString("0.0000 Seconds"), True) : DND.GenSystem.DoEvents()
        End If
    End Sub
    Private Sub PlnSel_Click(sender As Object, e As EventArgs) Handles PlnSel.Click
        ' Hides the form and shows it again, giving the user access to the drawing in between.
        FormHide(ActEdt, Me, False)
        FormShow(ActEdt, Me, False)
    End Sub
    Private Sub SrcSit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SrcSit.SelectedIndexChanged
        Dim NowStr As Date = Now
        EchoString(ActEdt, "DS> Collecting Site Parcel Data ... ", False) : DND.GenSystem.DoEvents()

        ' This local list shadows the ParLst control, which is why the control is reached below as
        ' Me.ParLst.
        Dim ParLst As List(Of String) = New List(Of String)
        Dim CDOC As acAppCivil = CivilApplication.ActiveDocument
        Dim CDWG As AD.Database = A.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' The dictionary is rebuilt for every site change, so it only ever holds the current
        ' site's parcels.
        ParDic.Clear()
        Using TR As AD.Transaction = CDWG.TransactionManager.StartTransaction
            Dim SITLSARG As ObjectIdCollection = CDOC.GetSiteIds
            For Each SITID As ObjectId In SITLSARG
                Dim CSIT As Site = SITID.GetObject(OpenMode.ForRead)
                ' The site name is compared without case and only the first matching site is used.
                If CSIT.Name.ToUpper = SrcSit.Text.ToUpper Then
                    Dim PARLSARG As ObjectIdCollection = CSIT.GetParcelIds
                    For Each PLNID As ObjectId In PARLSARG
                        Dim CPLN As Parcel = PLNID.GetObject(OpenMode.ForRead)
                        ' Parcel data is looked up with the key "site | parcel". ParDic.Add throws
                        ' if two parcels in the site share a name.
                        Dim PRNFO As Parcels.ParcelInfo = Parcels.GetData(SrcSit.Text & " | " & CPLN.Name, True)
                        ParDic.Add(CPLN.Name, PRNFO)
                        ParLst.Add(CPLN.Name)
                    Next
                    Exit For
                End If
            Next
            TR.Commit()
        End Using
        ' GenStrings.SortNumericAlpha orders the names before they are shown.
        DND.GenStrings.SortNumericAlpha(ParLst)
        Me.ParLst.Items.Clear()
        Me.ParLst.Items.AddRange(ParLst.ToArray)
        ' Defaults derived from the site. For a site "North" the table becomes "NORTH-ODTABLE" and
        ' the layer "North-Polylines"; both remain editable before Accept.
        Me.TblNam.Text = SrcSit.Text.ToUpper & "-ODTABLE"
        Me.LayLst.Text = SrcSit.Text & "-Polylines"
        EchoString(ActEdt, "DS> Collecting Site Parcel Data ... " & Now.Subtract(NowStr).TotalSeconds.ToString("0.0000 Seconds"), True) : DND.GenSystem.DoEvents()
        ' Every parcel of a newly chosen site starts selected, which also fills the field list.
        ParAll_Click(Nothing, Nothing)
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub LayerPrepare()
        ' When LayEmp is checked, every entity on the target layer is found through a layer-name
        ' filter and erased. This runs inside the caller's open transaction, which these ForWrite
        ' opens depend on.
        If LayEmp.Checked Then
            Dim FilLst As List(Of AD.TypedValue) = New List(Of AD.TypedValue)
            FilLst.Add(New AD.TypedValue(CType(AD.DxfCode.LayerName, Integer), LayLst.Text))
            Dim SlFlt As AE.SelectionFilter = New AE.SelectionFilter(FilLst.ToArray)
            Dim SrResult As AE.PromptSelectionResult = ActEdt.SelectAll(SlFlt)
            If SrResult.Status = AE.PromptStatus.OK Then
                For Each ObjID As ObjectId In SrResult.Value.GetObjectIds
                    Dim CNTOTY As AD.Entity = ObjID.GetObject(OpenMode.ForWrite)
                    CNTOTY.Erase()
                Next
            End If
        End If
        ' Creates or finds the layer through SupExtDatabase.LayerAdd and keeps its id for the
        ' polylines added afterwards.
        Me.LayOid = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, LayLst.Text, -1)
    End Sub
End Class
