' Imports polygon records from an ESRI shapefile and its matching .dbf into Civil 3D. Each
' single-ring shape becomes a model-space polyline, and then a parcel in a site, with the checked
' dbf fields attached as extended data. ShpSel_Click checks the file header and fills the field
' grid and the three field lists; WinPik_Click can fill an optional window that limits which
' shapes are imported. Accept_Click depends on both and runs everything in one transaction. SitDic
' is filled on load and grows during import, and the chosen site name is saved to the registry
' when the form closes.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports DotNetSupp
Imports System.IO

''' <summary>
''' Read Parcels From Shape File
''' </summary>
''' <remarks></remarks>
Public Class ParShapeRead

    Private DbfFil As String = ""
    ' Site Selection
    Private SitDic As New Dictionary(Of String, ObjectId)
    ' Registry Key
    Private ObjKey As String = "ParShpRed"

    ' Accept Button - Read Shape File
    Private Sub Accept_Click(ByVal sender As System.Object,
                                ByVal e As System.EventArgs) Handles Accept.Click
        If GenStrings.IsValid(ShpFil.Text) Then
            If GenStrings.IsValid(NamLst.Text) Then
                Dim ShpExt As New Extents3d
                Dim ExtFlg As Boolean = False
                ' The window filter is used only when all four boxes hold valid text; if any box
                ' is empty, every shape is imported. The text is converted to numbers implicitly,
                ' and WinPik_Click writes it with three decimals.
                If GenStrings.IsValid(NorMin.Text) AndAlso GenStrings.IsValid(EasMin.Text) Then
                    If GenStrings.IsValid(NorMax.Text) AndAlso GenStrings.IsValid(EasMax.Text) Then
                        Dim MinPnt As New Point3d(EasMin.Text, NorMin.Text, 0)
                        Dim MaxPnt As New Point3d(EasMax.Text, NorMax.Text, 0)
                        ShpExt = New Extents3d(MinPnt, MaxPnt)
                        ExtFlg = True
                    End If
                End If
                Using Shp As New ShapeFile
                    Shp.Open(ShpFil.Text)
                    ' Only polygon shapefiles are imported, which repeats the header check from
                    ' ShpSel_Click against the opened file.
                    If Shp.FileType = ShapeSupport.ShapeType.Polygon Then
                        Dim ShpCnt As Integer = Shp.Count
                        Dim ShpInc As Integer = 1
                        ' Selected Fields
                        Dim FldSet As New List(Of GenDataTable.DataField)
                        ' Grid columns are 0 checkbox, 1 field name, 2 type, 3 length and 4
                        ' decimals, matching the row layout added in ShpSel_Click; only checked
                        ' rows become field definitions.
                        For Row As Integer = 0 To FldGrd.RowCount - 1
                            If FldGrd(0, Row).Value = True Then
                                Dim NewFld As New GenDataTable.DataField()
                                NewFld.FldNam = FldGrd(1, Row).Value
                                NewFld.FldTyp = FldGrd(2, Row).Value
                                NewFld.FldLen = FldGrd(3, Row).Value
                                NewFld.FldDec = FldGrd(4, Row).Value
                                FldSet.Add(NewFld)
                            End If
                        Next Row
                        Dim StrTim As Date = Now
                        Dim ObjRej As New List(Of ObjectId)
                        EchoString(ActEdt, "DS> Processing Parcel Data ... ", False)
                        DoEvents()
                        Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
                        Using Tx As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                            ' Model Space
                            Dim MdlSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                            ' Progress Meter
                            ProgressInit(ActEdt, "Evaluating:", 100)
                            DoEvents()
                            Dim StaId As New ObjectId
                            ' If the site box holds a name that is not a shapefile field, it is
                            ' taken as a literal site name and created once before the loop;
                            ' otherwise the site is chosen per record inside the loop.
                            If Not GenDataTable.Contains(Shp.FieldList, SitLst.Text) Then
                                StaId = AddSite(CivDoc, SitLst.Text)
                            End If
                            ' Counters
                            Dim ParCnt As Integer = 0
                            Dim PrvPrg As Integer = 0
                            ' Base for automatic parcel names: a 14-digit yyyyMMddHHmmss stamp, a
                            ' dash and a five-digit counter, so the third unnamed parcel ends in
                            ' -00003.
                            Dim StrNow As String = System.DateTime.Now.ToString("yyyyMMddHHmmss")
                            For Index As Integer = 0 To ShpCnt - 1
                                ' Read Points From Shape File
                                Dim VtxLst As List(Of List(Of Point3d)) = Shp.ReadPoints(Index)
                                ' Read Data From Shape File
                                Dim DatDic As Dictionary(Of String, String) = Shp.ReadData(Index)
                                ' Get Site Id
                                If GenDataTable.Contains(Shp.FieldList, SitLst.Text) Then
                                    ' A record without the site field keeps StaId from the
                                    ' previous record. A new site value creates a site and caches
                                    ' it; a repeated value reuses the cached id.
                                    If DatDic.ContainsKey(SitLst.Text) Then
                                        If Not SitDic.ContainsKey(DatDic(SitLst.Text)) Then
                                            StaId = Autodesk.Civil.DatabaseServices.Site.Create(CivDoc, DatDic(SitLst.Text))
                                            SitDic.Add(DatDic(SitLst.Text), StaId)
                                        Else
                                            StaId = SitDic(DatDic(SitLst.Text))
                                        End If
                                    End If
                                End If
                                Dim ParSit As Autodesk.Civil.DatabaseServices.Site = StaId.GetObject(OpenMode.ForRead)
                                ' Get Parcel's Name
                                Dim ParNam As String = ""
                                ' "<Auto>" means no name field was chosen. A chosen field whose
                                ' value is invalid also falls through to an automatic name below.
                                If NamLst.Text <> "<Auto>" Then
                                    ParNam = DatDic(NamLst.Text)
                                End If
                                If IsInvalid(ParNam) Then
                                    ParCnt += 1
                                    ParNam = StrNow & "-" & ParCnt.ToString("00000")
                                End If
                                ' The description comes from the field chosen in DesLst, or is
                                ' empty when the record lacks it.
                                Dim ParTxt As String = SupExtDictionary.TryGetValue(DatDic, DesLst.Text, "")

                                ' Process Shaped Loops
                                If VtxLst.Count = 1 Then
                                    Dim VtxShp As List(Of Point3d) = VtxLst.Item(0)
                                    Dim ShpFlg As Boolean = True
                                    If ExtFlg Then
                                        ' The shape is kept only if its bounding box overlaps the
                                        ' picked window.
                                        ShpFlg = SupExtExtents3d.Overlaps(ShpExt, SupExtPoint3d.Extents(VtxShp), True)
                                    End If
                                    If ShpFlg Then
                                        ' The polyline must be in model space and registered with
                                        ' the transaction before AddPolyline, because the parcel
                                        ' is built from its ObjectId.
                                        Dim PolObj As Entity = SupExtPoint3d.ToPolyline(VtxShp)
                                        PolObj.SetDatabaseDefaults()
                                        MdlSpc.AppendEntity(PolObj)
                                        Tx.AddNewlyCreatedDBObject(PolObj, True)
                                        ' Parcels are addressed as "Site|Name" here and in
                                        ' SetExtended below.
                                        Dim PolId As ObjectId = Parcels.AddPolyline(ParSit.Name & "|" & ParNam, PolObj.ObjectId, ParTxt)
                                        If PolId.IsValid Then
                                            Dim ParEnt As Autodesk.Civil.DatabaseServices.Parcel = PolId.GetObject(OpenMode.ForWrite)
                                            Dim ExtSet As Dictionary(Of String, String) = New Dictionary(Of String, String)
                                            ' Builds the field-name to value map for this record
                                            ' from the checked grid rows, in grid order, to match
                                            ' FldSet.
                                            For Row As Integer = 0 To FldGrd.RowCount - 1
                                                If FldGrd(0, Row).Value = True Then
                                                    Dim FldNam As String = FldGrd(1, Row).Value
                                                    ExtSet.Add(FldNam, DatDic(FldNam))
                                                End If
                                            Next Row
                                            ' Extended data is written only when at least one
                                            ' field is checked.
                                            If ExtSet.Count > 0 Then
                                                Parcels.SetExtended(ParSit.Name & "|" & ParNam, ExtSet, FldSet)
                                            End If
                                        Else
                                            ' A rejected polyline stays in model space, and its id
                                            ' is kept so that it can be selected after the import.
                                            ObjRej.Add(PolObj.ObjectId)
                                        End If
                                    End If
                                End If
                                ' Step The Progress Indicator
                                Dim StpPrg As Integer = CInt(((Index / ShpCnt) * 100))
                                If Not StpPrg = PrvPrg Then
                                    ProgressBump(ActEdt)
                                    PrvPrg = StpPrg
                                    DoEvents()
                                End If
                            Next Index
                            ProgressStop(ActEdt)
                            ' Commit comes only after the whole loop, so an exception anywhere in
                            ' the loop disposes the transaction uncommitted and no parcels,
                            ' polylines or sites from this run are kept.
                            Tx.Commit()
                        End Using
                        EchoString(ActEdt, "DS> Processing Parcel Data ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                        DoEvents()
                        ' Rejected polylines are left selected so they can be inspected after the
                        ' form closes.
                        If ObjRej.Count > 0 Then
                            EchoString(ActEdt, "DS> Civil3D Rejected (" & ObjRej.Count & ") Polylines, Currenly Selected", True)
                            SetSelection(ActEdt, ObjRej)
                        End If
                        ' Closing raises FormClosing, which saves the site name.
                        Me.Close()
                    Else
                        MsgBox("Shape Type Mismatch", MsgBoxStyle.Exclamation, Me.Text)
                    End If
                End Using
            Else
                MsgBox("No Parcel Name Field Specified", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox("No Shapefile Specified", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ' Cancel Button
    Private Sub Cancel_Click(ByVal sender As System.Object,
                                ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks every field row for import.
    ''' </summary>
    Private Sub FldAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FldAll.Click
        For Row As Integer = 0 To FldGrd.RowCount - 1
            FldGrd(0, Row).Value = True
        Next Row
    End Sub

    ''' <summary>
    ''' Reverses each row's check state.
    ''' </summary>
    Private Sub FldInv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FldInv.Click
        For Row As Integer = 0 To FldGrd.RowCount - 1
            FldGrd(0, Row).Value = Not FldGrd(0, Row).Value
        Next Row
    End Sub

    ''' <summary>
    ''' Unchecks every field row.
    ''' </summary>
    Private Sub FldNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FldNon.Click
        For Row As Integer = 0 To FldGrd.RowCount - 1
            FldGrd(0, Row).Value = False
        Next Row
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Saves the site text so that MainForm_Load can restore it next time.
        RegPutValue("C3DTools", ObjKey, "SitNam", SitLst.Text)
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppSupport.AppUseBlu)
        If Not Debugger.IsAttached Then
            Me.Text = "C3DTools " & Me.Text
        End If
        ' Restores the last site name, defaulting to "Common". Selecting index 0 below replaces
        ' this text whenever the drawing already has sites.
        SitLst.Text = RegGetValue("C3DTools", ObjKey, "SitNam", "Common")
        Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
        Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Reads the drawing's existing sites into the shared dictionary and lists their names;
            ' the list is sorted after it is filled.
            SitDic = SiteDictionary(CivDoc)
            If SitDic.Count > 0 Then
                For Each Sit As KeyValuePair(Of String, ObjectId) In SitDic
                    SitLst.Items.Add(Sit.Key)
                Next
                SitLst.SelectedIndex = 0
                SitLst.Sorted = True
            End If
            Tx.Commit()
        End Using
    End Sub

    ' Help Button
    Private Sub ShoHlp_Click(ByVal sender As System.Object,
                                ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ' Shape Button
    Private Sub ShpSel_Click(ByVal sender As System.Object,
                                ByVal e As System.EventArgs) Handles ShpSel.Click

        Using DiaSel As New OpenFileDialog
            DiaSel.Filter = "ESRI Files (*.shp)|*.shp"
            DiaSel.Title = "Select Shape File"
            If DiaSel.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ShpFil.Text = DiaSel.FileName
                ' Validate Shape File
                Dim ShapeTyp As Integer = 0
                ' FileShare.ReadWrite lets the header be read even when another program has the
                ' file open.
                Using BinRdr As New BinaryReader(File.Open(ShpFil.Text, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                    ' In the shapefile header, the file code 9994 is big-endian at byte 0 and the
                    ' shape type is little-endian at byte 32, which plain ReadInt32 reads; a wrong
                    ' code leaves the type at 0, so the file is rejected.
                    Dim FilCod As Integer = GenBinary.ReadInt32(BinRdr, True)
                    If FilCod = 9994 Then
                        BinRdr.BaseStream.Seek(32, SeekOrigin.Begin)
                        ShapeTyp = BinRdr.ReadInt32
                    End If
                    BinRdr.Close()
                End Using
                ' Shape type 5 is Polygon in the shapefile standard.
                If ShapeTyp = 5 Then
                    ' Polygon Type, Check For Corresponding .DBF File
                    Dim DbfFil As String = IO.Path.ChangeExtension(ShpFil.Text, ".dbf")
                    If IO.File.Exists(DbfFil) Then
                        Dim FldLst As List(Of GenDataTable.DataField) = GenDataTable.DbfFields(DbfFil)
                        ' The fields of a file picked before are taken out, so only this file's fields are offered.
                        For Each OldRow As DataGridViewRow In FldGrd.Rows
                            SitLst.Items.Remove(OldRow.Cells(1).Value)
                            NamLst.Items.Remove(OldRow.Cells(1).Value)
                            DesLst.Items.Remove(OldRow.Cells(1).Value)
                        Next
                        FldGrd.Rows.Clear()
                        For Each NewFld As GenDataTable.DataField In FldLst
                            SitLst.Items.Add(NewFld.FldNam)
                            NamLst.Items.Add(NewFld.FldNam)
                            DesLst.Items.Add(NewFld.FldNam)
                            FldGrd.Rows.Add(True, NewFld.FldNam, NewFld.FldTyp, NewFld.FldLen, NewFld.FldDec)
                        Next
                        FldGrd.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                        ' Defaults the site to the shapefile's base name and the parcel names to
                        ' automatic numbering.
                        SitLst.Text = IO.Path.GetFileNameWithoutExtension(DiaSel.FileName)
                        NamLst.Text = "<Auto>"
                        FldGrd.AutoResizeColumns()
                        ' Accept is enabled only after a valid polygon file with its .dbf has been
                        ' loaded.
                        Accept.Enabled = True
                    Else
                        Dim ErrMsg As String = "Corresponding Data File Missing !!!"
                        MsgBox(ErrMsg, MsgBoxStyle.Exclamation, Me.Text)
                    End If
                Else
                    Dim ErrMsg As String = "Selected File Not Polygon Type !!!"
                    MsgBox(ErrMsg, MsgBoxStyle.Exclamation, Me.Text)
                End If
            End If
        End Using
    End Sub

    ' Pick Window
    Private Sub WinPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WinPik.Click
        ' The form is hidden so that the user can pick in the drawing, and it is shown again at
        ' the end whether or not the pick succeeded.
        FormHide(ActEdt, Me, False)
        ' Get Location From User
        Dim winPnt As Extents3d = New Extents3d
        Dim firPnt As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> First Corner:")
        Dim firRes As PromptPointResult = ActEdt.GetPoint(firPnt)
        If firRes.Status = PromptStatus.OK Then
            Dim secPnt As PromptCornerOptions = New PromptCornerOptions(vbCrLf & "DS> Other Corner:", firRes.Value)
            Dim secRes As PromptPointResult = ActEdt.GetCorner(secPnt)
            If secRes.Status = PromptStatus.OK Then
                ' AddPoint orders the corners whatever the pick order: picking (10,50) then
                ' (30,20) gives a minimum of (10,20) and a maximum of (30,50), so the min and max
                ' boxes stay consistent.
                winPnt.AddPoint(firRes.Value)
                winPnt.AddPoint(secRes.Value)
                NorMin.Text = Format(winPnt.MinPoint.Y, "0.000")
                EasMin.Text = Format(winPnt.MinPoint.X, "0.000")
                NorMax.Text = Format(winPnt.MaxPoint.Y, "0.000")
                EasMax.Text = Format(winPnt.MaxPoint.X, "0.000")
            End If
        End If
        FormShow(ActEdt, Me, False)
    End Sub

End Class
